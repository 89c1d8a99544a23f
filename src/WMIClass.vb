' Reads and changes data on remote Windows machines and shows any errors in message boxes. It
' covers share names and interactive users read over WMI, folder creation, deletion and renaming
' on UNC paths, and profile folders under the C$ administrative share. It also reads and writes
' the current-user proxy registry values through StdRegProv, and reads and edits NTFS access rules
' on folders. Every member is Shared and the class has no fields; the only common state is the
' Settings admin logon, password and DNS domain, read again on each call. Most folder and ACL
' members pair StartImpersonation with EndImpersonation on a new Impersonation object, ending it
' in a Finally or before each return. Many failures are reported in a message box rather than
' thrown, so callers often get an empty list, Nothing or False instead of an exception.
Imports System
Imports System.Management
Public Class WMIClass
    'Este método obtiene una lista de strings con las carpetas compartidas del servidor indicado 
    Public Shared Function getSharedElements(ByVal server As String) As List(Of String)
        ' Returns share names only, not paths, and connects with the stored admin logon. On a WMI
        ' or access error the message is shown and the list comes back empty. Other exception types
        ' reach the caller.
        Try
            Dim SharedElements As New List(Of String)
            Dim ObjOptions As New ConnectionOptions 'Opciones de conexión
            ObjOptions.Username = [Settings].adminLogon 'Definimos el usuario
            ObjOptions.Password = [Settings].adminPassword 'Definimos la contraseña
            ObjOptions.Impersonation = ImpersonationLevel.Impersonate 'Presuponemos que se quiere hacer con impersonate
            ' The namespace path is built by plain concatenation: server "FS01" gives
            ' "\\FS01\root\cimv2". The server must therefore be a bare host name, because "\\FS01"
            ' would produce four leading backslashes.
            Dim Scope As New ManagementScope("\\" + server + "\root\cimv2", ObjOptions) 'Nos conectamos al servidor de WMI que se nos pide
            ' Connecting explicitly makes bad credentials or an unreachable host fail here, inside
            ' the Try, rather than later when Searcher.Get would connect on its own.
            Scope.Connect()
            Dim Query As New ObjectQuery("SELECT * FROM Win32_Share") 'Definimos la consulta de WMI (en este caso, las carpetas compartidas
            Dim Searcher As New ManagementObjectSearcher(Scope, Query) 'Ejecutamos la consulta
            Dim share As ManagementObject
            ' Searcher.Get runs the query and yields one ManagementObject per share the server
            ' reports, administrative shares included. Names are added in the order WMI returns
            ' them.
            For Each share In Searcher.Get 'Para cada carpeta compartida, la añadimos en la lista
                SharedElements.Add(share.GetPropertyValue("Name").ToString())
            Next share
            Return SharedElements 'Y devolvemos esta lista de strings
        Catch e As ManagementException 'En caso de haber errores:
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        Catch e As System.UnauthorizedAccessException
            MessageBox.Show("Connection error (user name or password might be incorrect): " & e.Message)
        End Try
        ' Reached only after one of the two handlers above has shown its message, because the
        ' success path returns from inside the Try.
        Return New List(Of String)
    End Function

    'Obtiene el usuario de windows actual
    Public Shared Function getWinUser(ByVal computer As String) As String
        Dim strUser As New List(Of String)
        Dim strUsr As String
        ' Starts as an empty string, so a machine with no interactive sessions returns "" rather
        ' than Nothing.
        strUsr = ""
        Try
            ' The winmgmts moniker binds late to the WMI service of the named computer under the
            ' caller's own identity, unlike getSharedElements and the Internet Explorer members,
            ' which pass the Settings admin credentials.
            Dim objWMI = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & computer & "\root\cimv2")
            ' LogonType 2 selects interactive logons, that is, users signed in at the machine
            ' itself; network and service sessions are left out.
            Dim colItems = objWMI.ExecQuery("Select * from Win32_LogonSession Where LogonType = 2")
            Dim objItem
            Dim colItems2
            Dim objItem2
            For Each objItem In colItems
                ' For each session, an ASSOCIATORS OF query follows Win32_LoggedOnUser from the
                ' session, in the Dependent role, to its account, which supplies Domain and Name.
                ' The LogonId is spliced into the WQL text, so session 12345 gives
                ' {Win32_LogonSession.LogonId=12345}.
                colItems2 = objWMI.ExecQuery("Associators of {Win32_LogonSession.LogonId=" & objItem.LogonId & "} " & "Where AssocClass=Win32_LoggedOnUser Role=Dependent")
                For Each objItem2 In colItems2
                    strUsr = strUsr & objItem2.Domain & "\" & objItem2.Name
                Next
            Next
            ' Assigned only on success; if any step throws, the handler shows a message and the
            ' function returns Nothing, because its return value was never set.
            getWinUser = strUsr
        Catch ex As Exception
            MessageBox.Show("Error al intentar obtener el usuario actual de windows para el log: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates the subfolder nombre under \\server\Father under the process's own identity, since
    ''' no impersonation is started here. For example, server "FS01", Father "Data" and nombre "New"
    ''' create \\FS01\Data\New.
    ''' </summary>
    Public Shared Sub createFolder(ByVal Father As String, ByVal server As String, ByVal nombre As String)
        Try
            Dim dir As String
            dir = "\\" & server & "\" & Father
            ' When the parent is missing or unreachable, nothing happens and no message is shown.
            ' CreateDirectory also returns quietly when the child already exists, and creates
            ' intermediate folders when nombre contains backslashes.
            If (IO.Directory.Exists(dir)) Then
                IO.Directory.CreateDirectory(dir & "\" & nombre)
            End If
        Catch e As ManagementException
            ' Only ManagementException is handled here, so file-system errors from
            ' CreateDirectory, such as IOException or UnauthorizedAccessException, reach the
            ' caller.
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates nombre inside the full path dir while impersonating the Settings admin, after
    ''' checking the folder's FileSystemObject attribute value.
    ''' </summary>
    Public Shared Sub createFolderArbol(ByVal dir As String, ByVal nombre As String)
        Try
            Dim imp As New Impersonation
            ' The account name passed is the segment of adminLogon after the first backslash, so
            ' "CORP\admin" passes "admin", with userDNSDomain as the domain. An adminLogon without
            ' a backslash raises IndexOutOfRangeException here, before impersonation starts, and
            ' that exception reaches the caller.
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Dim direct As String
            direct = dir
            ' This inner Try/Finally ends impersonation once StartImpersonation has returned,
            ' whatever the folder operations throw.
            Try
                If (IO.Directory.Exists(direct)) Then
                    Dim fs, f
                    ' Attributes are read through the late-bound Scripting.FileSystemObject COM
                    ' object rather than System.IO. Because fs and f are untyped, each member
                    ' access is resolved at run time.
                    fs = CreateObject("Scripting.FileSystemObject")
                    f = fs.GetFolder(direct)
                    ' Attributes is compared as one number rather than bit by bit: a value of 16
                    ' passes, while 22 or more shows the system-folder message and creates
                    ' nothing.
                    If f.Attributes > 21 Then
                        MsgBox("No se pueden modificar las carpertas de sistema")
                    Else
                        Try
                            IO.Directory.CreateDirectory(direct & "\" & nombre)
                        Catch ex As AccessViolationException
                            ' These four handlers cover only the listed exception types. An
                            ' IOException or UnauthorizedAccessException from CreateDirectory
                            ' passes through the Finally, which ends impersonation, and then
                            ' reaches the caller.
                            MsgBox("Error al crear la nueva carpeta, no tiene permisos para crear carpetas " & ex.Message)
                        Catch ex As ArgumentNullException
                            MsgBox("Error al crear la nueva carpeta, la dirección en la que crear la carpeta no puede contener partes null " & ex.Message)
                        Catch ex As FormatException
                            MsgBox("Error al crear la nueva carpeta, el formato de la dirección en la que crear la carpeta no es válido " & ex.Message)
                        Catch ex As Data.DuplicateNameException
                            MsgBox("Error al crear la nueva carpeta, ya existe una carpeta con ese nombre " & ex.Message)
                        End Try
                    End If
                End If
            Finally
                imp.EndImpersonation()
            End Try
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes \\server\dir\nombre with all its contents. It runs without impersonation and without
    ''' the attribute test that deleteFolderArbol applies.
    ''' </summary>
    Public Shared Sub deleteFolder(ByVal dir As String, ByVal server As String, ByVal nombre As String)
        Try
            Dim dir_ As String
            dir_ = "\\" & server & "\" & dir & "\" & nombre
            If (IO.Directory.Exists(dir_)) Then
                ' The True argument makes the delete recursive. A missing folder is skipped with
                ' no message, and any IO or access error reaches the caller, since only
                ' ManagementException is handled.
                IO.Directory.Delete(dir_, True)
            End If
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the folder at the full path dir, and everything in it, while impersonating the
    ''' Settings admin, unless its attribute value is above 21.
    ''' </summary>
    Public Shared Sub deleteFolderArbol(ByVal dir As String)
        Try
            Dim direct As String
            direct = dir
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Try
                If (IO.Directory.Exists(direct)) Then
                    Dim fs, f
                    fs = CreateObject("Scripting.FileSystemObject")
                    f = fs.GetFolder(direct)
                    ' This is the negated form of the test in createFolderArbol: values of 21 or
                    ' less go on to the delete, and anything higher shows the system-folder
                    ' message.
                    If (Not (f.Attributes > 21)) Then
                        Try
                            ' The recursive delete is not all-or-nothing: if it fails partway, the
                            ' files and subfolders already removed stay removed.
                            IO.Directory.Delete(direct, True)
                        Catch ex As AccessViolationException
                            MsgBox("Error al eliminar la nueva carpeta, no tiene permisos para eliminar carpetas " & ex.Message)
                        Catch ex As ArgumentNullException
                            MsgBox("Error al eliminar la nueva carpeta, la dirección de la carpeta no puede contener partes null " & ex.Message)
                        Catch ex As FormatException
                            MsgBox("Error al eliminar la nueva carpeta, el formato de la dirección de la carpeta no es válido " & ex.Message)
                        End Try
                    Else
                        MsgBox("No se pueden modificar las carpertas de sistema")
                    End If
                End If
            Finally
                imp.EndImpersonation()
            End Try
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Renames a folder to nuevo within the same parent. The folder is given as a path without its
    ''' leading backslashes, such as "FS01\Data\Old". Bare servers and shares are refused with a
    ''' message.
    ''' </summary>
    Public Shared Sub renameFolder(ByVal dir As String, ByVal nuevo As String)
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Try
                Dim Split1 As String()
                Split1 = dir.Split("\")
                ' A length of 2 or less means the path is only a server or a server\share. The
                ' second test calls isDirectory on \\server\lastSegment, so for "FS01\Data\Old" it
                ' checks \\FS01\Old; a folder whose name matches a share on that server is refused
                ' as well. Because Or does not short-circuit, isDirectory runs even for short
                ' paths.
                If (Split1.Length <= 2 Or isDirectory("\\" & Split1(0) & "\" & Split1(Split1.Length - 1))) Then
                    MsgBox("No se pueden renombrar ni los servidores ni los recursos compartidos")
                Else
                    Dim fs, f
                    fs = CreateObject("Scripting.FileSystemObject")
                    ' GetFolder on a path that does not exist raises a COM error; the Finally ends
                    ' impersonation and the error then reaches the caller.
                    f = fs.GetFolder("\\" & dir)
                    If (Not (f.Attributes > 21)) Then
                        Dim aux As String
                        aux = ""
                        ' Rebuilds the parent path by prefixing every segment except the last with
                        ' a backslash: ["FS01","Data","Old"] gives "\FS01\Data".
                        For i As Integer = 0 To Split1.Length - 2
                            aux = aux & "\" & Split1(i)
                        Next
                        Dim actual As String
                        actual = aux
                        Try
                            ' One more backslash is added in front of actual, so for nuevo "New"
                            ' the move goes from \\FS01\Data\Old to \\FS01\Data\New.
                            ' Directory.Move raises IOException when the target already exists,
                            ' and that exception reaches the caller.
                            IO.Directory.Move("\\" & dir, "\" & actual & "\" & nuevo)
                        Catch ex As AccessViolationException
                            MsgBox("Error al renombrar la nueva carpeta, no tiene permisos para renombrar carpetas " & ex.Message)
                        Catch ex As ArgumentNullException
                            MsgBox("Error al renombrar la nueva carpeta, la dirección de la carpeta a renombrar no puede contener partes null " & ex.Message)
                        Catch ex As FormatException
                            MsgBox("Error al renombrar la nueva carpeta, el formato de la dirección de la carpeta a renombrar no es válido " & ex.Message)
                        Catch ex As Data.DuplicateNameException
                            MsgBox("Error al renombrar la nueva carpeta, ya existe una carpeta con ese nombre " & ex.Message)
                        End Try
                    Else
                        MsgBox("No se pueden modificar las carpertas de sistema")
                    End If
                End If
            Finally
                imp.EndImpersonation()
            End Try
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether the folder at dir passes the same attribute test the folder members use:
    ''' True for an attribute value of 21 or less, False above it.
    ''' </summary>
    Public Shared Function editableFolder(ByVal dir As String) As Boolean
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Dim edit As Boolean
            ' Starts as True, so only a successful read of an attribute value above 21 turns the
            ' result False.
            edit = True
            Try
                Dim Split1 As String()
                Split1 = dir.Split("\")
                Dim fs, f
                fs = CreateObject("Scripting.FileSystemObject")
                ' GetFolder on a missing path raises a COM error that no handler here catches;
                ' impersonation still ends in the Finally, and the exception reaches the caller.
                f = fs.GetFolder(dir)
                If f.Attributes > 21 Then
                    edit = False
                End If
            Finally
                imp.EndImpersonation()
            End Try
            ' Assigned only after the Finally. If a ManagementException is caught, the function
            ' returns False, the default for Boolean.
            editableFolder = edit
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Function

    ''' <summary>
    ''' Renames a user profile folder on a remote machine through its C$ administrative share, while
    ''' impersonating the Settings admin.
    ''' </summary>
    Public Shared Sub renameProfile(ByVal equipo As String, ByVal viejo As String, ByVal nuevo As String)
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Dim vieja, nueva As String
            vieja = "\\" & equipo & "\C$\Documents and Settings\" & viejo
            nueva = "\\" & equipo & "\C$\Documents and Settings\" & nuevo
            Try
                ' Only the folder is moved; this method changes nothing else about the profile.
                ' Move raises IOException when the new folder already exists, and that exception
                ' reaches the caller once the Finally has ended impersonation.
                IO.Directory.Move(vieja, nueva)
            Catch ex As AccessViolationException
                MsgBox("Error al renombrar el perfíl, no tiene permisos para renombrar el perfíl " & ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al renombrar el perfíl, la dirección o el nombre a con el que renombrar el perfíl es nulo " & ex.Message)
            Catch ex As FormatException
                MsgBox("Error al renombrar el perfíl, el formato de la dirección o del nuevo nombre no es válida " & ex.Message)
            Catch ex As Data.DuplicateNameException
                MsgBox("Error al renombrar el perfíl, ya existe un perfíl con ese nombre " & ex.Message)
            Finally
                ' This Finally belongs to the same Try as the handlers above, so impersonation
                ' ends after a handled error as well as after success.
                imp.EndImpersonation()
            End Try
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Sub

    'Booleana que indica si existe la carpeta indicada
    Public Shared Function isDirectory(ByVal dir As String) As Boolean
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Dim direct As String
            direct = dir
            ' Directory.Exists returns False instead of throwing when a path is missing,
            ' unreachable or denied. Each branch ends impersonation itself before returning.
            If (IO.Directory.Exists(direct)) Then
                imp.EndImpersonation()
                Return True
            Else
                imp.EndImpersonation()
                Return False
            End If
        Catch e As ManagementException
            ' If a ManagementException is caught, the function falls through and returns False.
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Function

    'Booleana que indica si name es un perfíl en el equipo indicado
    Public Shared Function isProfile(ByVal computer As String, ByVal name As String) As Boolean
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Dim dir As String
            ' Builds the same Documents and Settings path that renameProfile uses, on drive C
            ' through the C$ share.
            dir = "\\" & computer & "\C$\Documents and Settings\" & name
            Try
                ' Only an existing directory counts as a profile; a file with that name and a
                ' missing path both return False. The Finally ends impersonation even though every
                ' branch returns from inside the Try.
                If (IO.Directory.Exists(dir)) Then
                    Return True
                ElseIf (IO.File.Exists(dir)) Then
                    Return False
                Else
                    Return False
                End If
            Finally
                imp.EndImpersonation()
            End Try
        Catch e As ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Function
    'Este método obtiene una lista de strings con las carpetas que hay dentro de unarecurso compartido (no estan compartidas)
    Public Shared Function SFolderelements3(ByVal direccion As String) As List(Of String)
        Try
            Dim Folderelements As New List(Of String)
            Dim imp As New Impersonation
            imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
            Try
                Dim Auxiliar As String
                Dim equipo, compartido As String
                ' Substring(2) drops the two leading backslashes of a UNC path, so \\FS01\Data\Sub
                ' becomes FS01\Data\Sub. A string shorter than two characters raises
                ' ArgumentOutOfRangeException, which reaches the caller.
                Auxiliar = direccion.Substring(2)
                Dim Split2 As String()
                Split2 = Auxiliar.Split("\")
                ' For that example, equipo takes the first segment, FS01, and compartido the last
                ' segment, Sub.
                equipo = Split2(0)

                compartido = Split2(Split2.Length - 1)

                Dim fs, f, sub_
                fs = CreateObject("Scripting.FileSystemObject")
                ' The listing is read through FileSystemObject on the full path. A missing folder
                ' raises a COM error, which passes through the Finally to the caller.
                f = fs.GetFolder(direccion)
                ' When the attribute value is above 21, the list is returned empty and no message
                ' is shown.
                If (Not (f.Attributes > 21)) Then
                    sub_ = f.Subfolders
                    ' Only direct subfolders are listed, by name without their path:
                    ' \\FS01\Data\Sub with children A and B yields ["A","B"]. The count test just
                    ' skips the loop for an empty folder.
                    If sub_.count > 0 Then
                        For Each Shared_ In sub_
                            Dim Address As String = Shared_.Name
                            Folderelements.Add(Address)
                        Next Shared_
                    End If
                End If
            Finally
                imp.EndImpersonation()
            End Try
            ' Returned after impersonation has ended. If a ManagementException is caught, the
            ' function returns Nothing rather than a list.
            Return Folderelements 'Y devolvemos esta lista de strings
        Catch e As ManagementException 'En caso de haber errores:
            MessageBox.Show("An error occured while querying for WMI data: " & e.Message)
        End Try
    End Function
    'Obtiene una lista con los datos generales de Internet Explorer. 0 si no está habilitado 1 si lo está, 2 direciones, 3 excepciones
    Public Shared Function IExplorerDatos(ByVal computer As String) As IList(Of String)
        Try
            Dim Datos As New List(Of String)
            Dim connection_, Registry
            Dim keyPath, value, proxyen As String
            ' The late-bound SWbemLocator connects to the remote root\DEFAULT namespace, where the
            ' StdRegProv registry provider lives, using the Settings admin logon and password.
            connection_ = CreateObject("WbemScripting.SWbemLocator")
            Registry = connection_.ConnectServer(computer, "Root\DEFAULT", [Settings].adminLogon, [Settings].adminPassword)
            '-2147483647 0x80000001 [Objem] == HKEY_CURRENT_USER
            Dim key1
            key1 = Registry.Get("StdRegProv")
            keyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings" 'Ruta estándar en el registro para las configuraciones de internet explorer
            value = "ProxyEnable" 'Indica si el proxy está habilitado
            Try
                ' Through StdRegProv, HKEY_CURRENT_USER is the hive of the account the WMI
                ' connection runs as, so these are that account's settings on the machine. The
                ' fourth argument is filled by reference through late binding, which means proxyen
                ' holds the DWORD as text, for example "1".
                key1.GetDWORDValue(&H80000001, keyPath, value, proxyen)
                ' The result list is positional: index 0 is ProxyEnable, 1 is ProxyServer and 2 is
                ' ProxyOverride. If this read throws, nothing is added, and the later values move
                ' down one index.
                Datos.Add(proxyen) 'Está habilitado el proxy si el valor devuelto por GETDWORD es uno
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado: " & ex.Message)
            End Try
            value = "ProxyServer" 'Indica la dirección del proxy 
            Dim direccion As String
            Try
                ' An InvalidCastException while reading adds an empty string in place of the
                ' value, which keeps the next entry at its index. Any other exception shows a
                ' message and adds nothing.
                key1.GetStringValue(&H80000001, keyPath, value, direccion)
                Datos.Add(direccion)
            Catch e As InvalidCastException
                Datos.Add("")
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado, error al cargar el nombre de proxy: " & ex.Message)
            End Try
            value = "ProxyOverride" 'Indica las excepciones para las que no se usa el proxy
            Dim excepciones As String
            Try
                ' Handled the same way as ProxyServer, so an InvalidCastException still leaves
                ' three entries when the first two reads succeeded.
                key1.GetStringValue(&H80000001, keyPath, value, excepciones)
                Datos.Add(excepciones)
            Catch e As InvalidCastException
                Datos.Add("")
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado, error al cargar las excepciones de proxy: " & ex.Message)
            End Try
            ' Returns the entries that were added, from none to three. A failure to connect or to
            ' get StdRegProv goes to the outer handler, and the function then returns Nothing.
            Return Datos
        Catch ex As Exception
            MessageBox.Show("El nombre que se ha insertado para cargar los datos de internet explorer no es válido: " & ex.Message)
        End Try
    End Function

    'Carga los datos introducidos en Internet EXPLORER
    Public Shared Sub IExplorerCarga(ByVal computer As String, ByVal enabled As String, ByVal proxy As String, ByVal exceptions As String)
        Try
            Dim connection_, Registry
            Dim keyPath, value, proxyen As String
            connection_ = CreateObject("WbemScripting.SWbemLocator")
            ' Connects the same way as IExplorerDatos, so the values written go to the
            ' current-user hive of the account the connection runs as.
            Registry = connection_.ConnectServer(computer, "Root\DEFAULT", [Settings].adminLogon, [Settings].adminPassword)
            '-2147483647 0x80000001 [Objem] == HKEY_CURRENT_USER
            Dim key2 As Object
            key2 = Registry.Get("StdRegProv")
            keyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings" 'Ruta estándar en el registro para las configuraciones de internet explorer
            value = "ProxyEnable" 'Indica si el proxy está habilitado
            ' enabled is a String compared with the number 1, so Visual Basic converts it to a
            ' number first. "1" turns the proxy on and "0" or any other number turns it off.
            ' Non-numeric text, including "", raises InvalidCastException, which goes to the outer
            ' handler.
            If (enabled = 1) Then 'Si el estado del campo en el que se especifica si el proxy está habilitado es 1 indica que sí está habilitado, si no no
                ' proxyen is declared as String, so it holds "1" or "0" when passed to
                ' SetDWORDValue.
                proxyen = 1
            Else
                proxyen = 0
            End If
            ' Each of the three writes has its own Try, so a failed ProxyEnable write still lets
            ' ProxyServer and ProxyOverride be written, and a partial failure leaves some values
            ' updated and others not.
            Try
                ' StdRegProv reports failure through its return value rather than by throwing; 0
                ' means success, and any other code is shown to the user.
                Dim resultado = key2.SetDWORDValue(&H80000001, keyPath, value, proxyen)
                If resultado <> 0 Then
                    MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, código de error " & resultado)
                End If
            Catch ex As AccessViolationException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, no tiene permisos para establecer el estado de internet explorer " & ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, no puede haber argumentos nulos " & ex.Message)
            Catch ex As FormatException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, uno o varios argumentos no están en el formato adecuado " & ex.Message)
            Catch ex As Exception
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer " & ex.Message)
            End Try
            value = "ProxyServer" 'Indica la dirección del proxy 
            Dim direccion = proxy
            Try
                ' The proxy text is written as given, with no check of its format, and an empty
                ' string is stored as an empty ProxyServer value.
                Dim resultado = key2.SetStringValue(&H80000001, keyPath, value, direccion)
                If resultado <> 0 Then
                    MsgBox("Error al establecer el proxy para Internet Explorer, código de error " & resultado)
                End If
            Catch ex As AccessViolationException
                MsgBox("Error al establecer el proxy para Internet Explorer, no tiene permisos para establecer el proxy para internet explorer " & ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al establecer el proxy para Internet Explorer, no puede haber argumentos nulos " & ex.Message)
            Catch ex As FormatException
                MsgBox("Error al establecer el proxy para Internet Explorer uno o varios argumentos no están en el formato adecuado " & ex.Message)
            Catch ex As Exception
                MsgBox("Error al establecer el proxy para Internet Explorer " & ex.Message)
            End Try
            value = "ProxyOverride" 'Indica las excepciones para las que no se usa el proxy
            Dim excepciones = exceptions
            Try
                Dim resultado = key2.SetStringValue(&H80000001, keyPath, value, excepciones)
                If resultado <> 0 Then
                    MsgBox("Error al establecer las excepciones para Internet Explorer, código de error " & resultado)
                End If
            Catch ex As AccessViolationException
                MsgBox("Error al establecer las excepciones para Internet Explorer, no tiene permisos para establecer el proxy para internet explorer " & ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al establecer las excepciones para Internet Explorer, no puede haber argumentos nulos " & ex.Message)
            Catch ex As FormatException
                MsgBox("Error al establecer las excepciones para Internet Explorer uno o varios argumentos no están en el formato adecuado " & ex.Message)
            Catch ex As Exception
                MsgBox("Error al establecer las excepciones para Internet Explorer " & ex.Message)
            End Try
        Catch ex As Exception
            ' Reached when the connection or the StdRegProv lookup fails, or when enabled is not
            ' numeric. In each of these cases no value has been written yet.
            MessageBox.Show("Nombre de máquina no válido: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists each account that appears in any access rule on the folder, explicit or inherited,
    ''' once each and in rule order, while impersonating the Settings admin.
    ''' </summary>
    Public Shared Function getElementsP(ByVal carpeta As String) As List(Of String)
        Dim imp As New Impersonation
        ' Impersonation starts before the Try, so the Finally ends it however the rule reading
        ' turns out; an error raised by StartImpersonation itself reaches the caller directly.
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim dirInfo As System.IO.DirectoryInfo

        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule
        Dim permisos_generales As New List(Of String)

        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)

            dSec = dirInfo.GetAccessControl
            ' The two True arguments include both explicit and inherited rules. Passing the
            ' NTAccount type asks for identities in DOMAIN\name form rather than as SIDs.
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))

            For Each aRule In rules
                ' Every rule read from a DirectorySecurity is a FileSystemAccessRule, so this cast
                ' holds for each rule.
                fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                ' Contains uses ordinal, case-sensitive string equality, so an account with both
                ' an allow rule and a deny rule is listed once, at the position of its first rule.
                If permisos_generales.Contains(fsarX.IdentityReference.Value) = False Then 'Para que no aparezcan repetidos
                    permisos_generales.Add(fsarX.IdentityReference.Value)
                End If
            Next

        Catch ex1 As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex1.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        Finally
            imp.EndImpersonation()
        End Try

        ' After a handled error, the list holds only the accounts found before the failure,
        ' possibly none.
        Return permisos_generales
    End Function
    ''' <summary>
    ''' Reads the rules the same way as getElementsP, but lists an account only if at least one of
    ''' its rules is inherited from a parent folder.
    ''' </summary>
    Public Shared Function getElementsPH(ByVal carpeta As String) As List(Of String)
        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim dirInfo As System.IO.DirectoryInfo

        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule
        Dim permisos_generales As New List(Of String)

        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)

            dSec = dirInfo.GetAccessControl
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))

            For Each aRule In rules
                fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                ' Both conditions are tested for each rule, so an account whose first rule is
                ' explicit and whose second is inherited is still added, at the position of the
                ' inherited rule.
                If permisos_generales.Contains(fsarX.IdentityReference.Value) = False AndAlso fsarX.IsInherited Then 'Para que no aparezcan repetidos
                    permisos_generales.Add(fsarX.IdentityReference.Value)
                End If
            Next

        Catch ex1 As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex1.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        Finally
            imp.EndImpersonation()
        End Try

        Return permisos_generales
    End Function

    Public Shared Function GetPermission(ByVal carpeta As String, ByVal user As String, ByVal permis As String) As Boolean()
        ' flags(3) declares four entries, indexes 0 to 3.
        Dim flags(3) As Boolean
        ' All four flags start as False, so an unknown permission name, an unmatched user or a
        ' handled error returns all False. Flag 0 means a matching allow rule was found, flag 1 a
        ' matching deny rule, and flag 2 that a matching rule is inherited; flag 3 is never set.
        flags(0) = False
        flags(1) = False
        flags(2) = False
        flags(3) = False

        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim dirInfo As System.IO.DirectoryInfo
        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule
        Dim lista() As String
        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)
            dSec = dirInfo.GetAccessControl
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))
            For Each aRule In rules
                fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                ' Rules whose propagation flags are exactly InheritOnly apply only to children, so
                ' they are skipped. A combination such as InheritOnly Or NoPropagateInherit is not
                ' equal to InheritOnly and is still checked.
                If fsarX.PropagationFlags <> System.Security.AccessControl.PropagationFlags.InheritOnly Then
                    lista = fsarX.IdentityReference.Value.Split("\")
                    If lista.Last() = user Then
                        ' permis must be one of the six labels spelled as written in these
                        ' branches; any other text matches no branch and leaves every flag False.
                        If permis = "Control total" Then
                            ' A rule matches when it contains every bit of the requested right. A
                            ' FullControl rule therefore satisfies each weaker label below as
                            ' well, while a rule holding only Read does not satisfy Control total.
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.FullControl) = System.Security.AccessControl.FileSystemRights.FullControl Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    ' Flags only accumulate across rules: with an explicit allow
                                    ' and an inherited deny for the same right, flags 0, 1 and 2
                                    ' all come back True, and the caller must weigh them.
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Modificar" Then
                            ' Modify includes the read, execute and write bits, so a Modify rule
                            ' also sets the flags for Lectura y ejecución, Leer and Escribir.
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Modify) = System.Security.AccessControl.FileSystemRights.Modify Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Lectura y ejecución" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.ReadAndExecute) = System.Security.AccessControl.FileSystemRights.ReadAndExecute Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Mostrar el contenido de la carpeta" Then
                            ' This label is tested against the single ReadData bit, so Read,
                            ' ReadAndExecute, Modify and FullControl rules all count for it too.
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.ReadData) = System.Security.AccessControl.FileSystemRights.ReadData Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Leer" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Escribir" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex1 As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex1.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)

        Finally
            imp.EndImpersonation()
        End Try

        ' Returned after impersonation ends; callers read indexes 0 to 3.
        Return flags
    End Function
    ''' <summary>
    ''' Adds an allow or deny rule with the right named by permis for user, then writes the folder's
    ''' security back, all while impersonating the Settings admin. It is declared without a return
    ''' type and has no Return, so it returns Nothing.
    ''' </summary>
    Public Shared Function AddPermission(ByVal carpeta As String, ByVal user As String, ByVal permis As String, ByVal tipo As String)
        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        ' These two calls sit outside the Try that builds the rule, so a folder that cannot be
        ' opened raises to the caller before any rule is built. Edits to dirSecurity change
        ' nothing on disk until SetAccessControl writes them back.
        Try
            Dim dirInfo = New System.IO.DirectoryInfo(carpeta)
            Dim dirSecurity = dirInfo.GetAccessControl()
            Try
                'Crear ACL nuevo sobre la carpeta con herencia a contenedores y objetos
                If permis = "Control total" Then
                    ' Any tipo other than "allow", such as "deny" or an empty string, builds a
                    ' Deny rule.
                    If tipo = "allow" Then
                        ' Rules carry ContainerInherit Or ObjectInherit with
                        ' PropagationFlags.None, so the right applies to the folder, its
                        ' subfolders and its files. The identity is whatever MailClass.GetTrustee
                        ' returns for user.
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Modificar" Then
                    If tipo = "allow" Then
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Lectura y ejecución" Then
                    If tipo = "allow" Then
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Mostrar el contenido de la carpeta" Then
                    If tipo = "allow" Then
                        ' This label maps to the ReadData right alone, the same bit that
                        ' GetPermission tests for it.
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadData, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadData, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Leer" Then
                    If tipo = "allow" Then
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Read, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Read, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Escribir" Then
                    If tipo = "allow" Then
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Write, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Write, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                End If
            Catch e As AccessViolationException
                MsgBox("Error al crear un permiso sobre la carpeta " & e.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error, al crear un permiso sobre la carpeta se viola una restricción " & e.Message)
            End Try
            'Aplicar el objeto DirectorySecurity al DirectoryInfo
            Try
                ' This write runs even when permis matched no branch, and then writes the folder's
                ' rules back unchanged. Exceptions such as UnauthorizedAccessException are not
                ' among the handled types and reach the caller after impersonation ends.
                dirInfo.SetAccessControl(dirSecurity)
            Catch ex As AccessViolationException
                MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & e.Message)
            End Try
        Finally
            imp.EndImpersonation()
        End Try
    End Function
    ''' <summary>
    ''' Builds the same rule that AddPermission builds from user, permis and tipo, and removes it
    ''' from the folder's security. Like AddPermission, it returns Nothing.
    ''' </summary>
    Public Shared Function RemovePermission(ByVal carpeta As String, ByVal user As String, ByVal permis As String, ByVal tipo As String)
        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Try
            Dim dirInfo = New System.IO.DirectoryInfo(carpeta)
            Dim dirSecurity = dirInfo.GetAccessControl()
            Try
                'Eliminar el ACL de la carpeta con herencia a contenedores y objetos
                If permis = "Control total" Then
                    If tipo = "allow" Then
                        ' The rule passed for removal has the same container-and-object
                        ' inheritance flags and no propagation flags as AddPermission's, so
                        ' removal is aimed at rules created that way.
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Modificar" Then
                    If tipo = "allow" Then
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Lectura y ejecución" Then
                    If tipo = "allow" Then
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadAndExecute, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Mostrar el contenido de la carpeta" Then
                    If tipo = "allow" Then
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadData, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.ReadData, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Leer" Then
                    If tipo = "allow" Then
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Read, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Read, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                ElseIf permis = "Escribir" Then
                    If tipo = "allow" Then
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Write, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow))
                    Else
                        dirSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), System.Security.AccessControl.FileSystemRights.Write, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Deny))

                    End If
                End If
            Catch e As AccessViolationException
                MsgBox("Error al eliminar un permiso de la lista de permisos sobre la carpeta, se viola una restricción " & e.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error, al eliminar un permiso de la lista de permisos sobre la carpeta, error de formato " & e.Message)
            End Try
            'Aplicar el objeto DirectorySecurity al DirectoryInfo
            Try
                ' The security is written back even when no branch matched, which leaves the
                ' folder's rules as they were.
                dirInfo.SetAccessControl(dirSecurity)
            Catch ex As AccessViolationException
                MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & e.Message)
            End Try
        Finally
            imp.EndImpersonation()
        End Try
    End Function
    ''' <summary>
    ''' Strips from user every right that appears in any rule on the folder, whichever account that
    ''' rule belongs to, while impersonating the Settings admin. It returns Nothing.
    ''' </summary>
    Public Shared Function RemoveAllPermissions(ByVal carpeta As String, ByVal user As String)
        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim dirInfo As System.IO.DirectoryInfo

        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule

        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)
            dSec = dirInfo.GetAccessControl
            ' The rule collection is a separate snapshot, so removals made on dSec inside the loop do
            ' not change what the loop visits. These three calls sit outside the Try that catches,
            ' so an error reading the folder's rules reaches the caller.
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))
            Try
                For Each aRule In rules
                    fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                    ' For example, a folder with Allow Read for Users and Deny Write for Guests
                    ' makes this remove Allow Read and Deny Write from user. The inheritance flags
                    ' are always the container-and-object pair, whatever the source rule had.
                    dSec.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(MailClass.GetTrustee(user), fsarX.FileSystemRights, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, fsarX.AccessControlType))
                Next
            Catch e As AccessViolationException
                MsgBox("Error al obtener la lista de permisos, se viola una restricción " & e.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error al obtener la lista de permisos, error de formato " & e.Message)
            End Try

            Try
                ' All removals are made in memory and then written by this single call; an error
                ' inside the loop still leads to this write, carrying the removals made so far.
                dirInfo.SetAccessControl(dSec)
            Catch ex As AccessViolationException
                MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex.Message)
            Catch e As Data.ConstraintException
                MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & e.Message)
            End Try
        Finally
            imp.EndImpersonation()
        End Try
    End Function
    ''' <summary>
    ''' Leaves the folder with only its explicit rules: it drops the inherited ones and turns off
    ''' inheritance from the parent, while impersonating the Settings admin.
    ''' </summary>
    Public Shared Sub RemoveHPerms(ByVal carpeta As String)
        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim dirInfo As System.IO.DirectoryInfo

        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule

        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)
            dSec = dirInfo.GetAccessControl
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))
            For Each aRule In rules
                fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                If fsarX.IsInherited Then
                    ' Inherited rules are removed one at a time from the in-memory security
                    ' object.
                    dSec.RemoveAccessRule(fsarX)
                End If
            Next
            ' True protects the folder from its parent's rules, and False discards the inherited
            ' rules instead of copying them in as explicit ones. An account that had access only
            ' through inheritance therefore loses it.
            dSec.SetAccessRuleProtection(True, False)
            ' Nothing changes on disk until this write, so if any earlier step throws, the folder
            ' keeps its inheritance.
            dirInfo.SetAccessControl(dSec)
        Catch ex1 As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex1.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)

        Finally
            imp.EndImpersonation()
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same matching rules as GetPermission and returns the same four flags with the
    ''' same meanings.
    ''' </summary>
    Public Shared Function GetInHeritedPermission(ByVal carpeta As String, ByVal user As String, ByVal permis As String) As Boolean()
        Dim flags(3) As Boolean
        flags(0) = False
        flags(1) = False
        flags(2) = False
        flags(3) = False

        Dim imp As New Impersonation
        imp.StartImpersonation([Settings].adminLogon.Split("\")(1), [Settings].userDNSDomain, [Settings].adminPassword)
        Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim dirInfo As System.IO.DirectoryInfo
        Dim dSec As System.Security.AccessControl.DirectorySecurity
        Dim fsarX As System.Security.AccessControl.FileSystemAccessRule
        Dim aRule As System.Security.AccessControl.AccessRule
        Dim lista() As String
        Try
            dirInfo = New System.IO.DirectoryInfo(carpeta)
            dSec = dirInfo.GetAccessControl
            rules = dSec.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))

            For Each aRule In rules
                fsarX = CType(aRule, System.Security.AccessControl.FileSystemAccessRule)
                Dim complete = ((fsarX.InheritanceFlags And System.Security.AccessControl.InheritanceFlags.ContainerInherit) Or (fsarX.InheritanceFlags And System.Security.AccessControl.InheritanceFlags.ObjectInherit)) <> 0
                ' Inherited and explicit rules are counted alike here; only flag 2 tells them
                ' apart.
                If fsarX.PropagationFlags <> System.Security.AccessControl.PropagationFlags.InheritOnly Then
                    lista = fsarX.IdentityReference.Value.Split("\")
                    If lista.Last() = user Then
                        If permis = "Control total" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.FullControl) = System.Security.AccessControl.FileSystemRights.FullControl Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Modificar" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Modify) = System.Security.AccessControl.FileSystemRights.Modify Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Lectura y ejecución" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.ReadAndExecute) = System.Security.AccessControl.FileSystemRights.ReadAndExecute Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Mostrar el contenido de la carpeta" Then
                            ' As in GetPermission, this label tests only the ReadData bit.
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.ReadData) = System.Security.AccessControl.FileSystemRights.ReadData Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Leer" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Read) = System.Security.AccessControl.FileSystemRights.Read Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        ElseIf permis = "Escribir" Then
                            If (fsarX.FileSystemRights And System.Security.AccessControl.FileSystemRights.Write) = System.Security.AccessControl.FileSystemRights.Write Then
                                If fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                                    flags(0) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                ElseIf fsarX.AccessControlType = System.Security.AccessControl.AccessControlType.Deny Then
                                    flags(1) = True
                                    If fsarX.IsInherited = True Then
                                        flags(2) = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex1 As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex1.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)

        Finally
            imp.EndImpersonation()
        End Try

        ' Returned after the Finally has ended impersonation; after a handled error the flags hold
        ' whatever was gathered before it.
        Return flags
    End Function
End Class
