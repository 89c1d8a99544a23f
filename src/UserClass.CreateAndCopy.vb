Imports System.DirectoryServices
Imports System.Management
Imports System.Reflection

Partial Public Class UserClass
    ''' <summary>
    ''' Creates the account under the OU whose distinguished name is OU_AC, then finds it again to
    ''' set its password and enable it. Errors from the first commit are shown but do not stop the
    ''' method. If creation failed, the later search finds nothing, so the password and enable steps
    ''' are skipped. Any other exception anywhere in the body ends in the outer catch with a message
    ''' box.
    ''' </summary>
    Public Shared Sub CreateAdAccount2(ByVal sUserName As String, ByVal sPassword As String, ByVal sFirstName As String, ByVal OU_AC As String, ByVal FullName As String)
        Try
            Dim uoDE As DirectoryEntries
            Dim uoCurrentOU As DirectoryEntry
            Dim uoLatestUser As DirectoryEntry
            Dim addOU As String
            Dim addOUarray() As String
            Dim i As Integer
            Dim path As Object

            ' The commas of the DN are rejoined with semicolons. For example,
            ' OU=Ventas,DC=ejemplo,DC=local becomes OU=Ventas;DC=ejemplo;DC=local. Of the two
            ' values derived here, only addOU is used later, when a rejected password makes the
            ' method call GenericClass.RemoveFromOU.
            addOUarray = OU_AC.Split(",")
            addOU = addOUarray(0)
            For i = 1 To addOUarray.Length - 1
                addOU = addOU + ";" + addOUarray(i)
            Next

            path = "LDAP://" + addOU

            Dim uoContainer As DirectoryEntry = New DirectoryEntry
            uoDE = uoContainer.Children

            'Get target OU
            uoCurrentOU = New DirectoryEntry("LDAP://" + Settings.ldapServerName + "/" + OU_AC)
            uoCurrentOU.Username = Settings.adminLogon
            uoCurrentOU.Password = Settings.adminPassword
            uoCurrentOU.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            'Create new user account
            uoLatestUser = uoCurrentOU.Children.Add("CN=" + FullName, "User")
            uoLatestUser.Username = Settings.adminLogon
            uoLatestUser.Password = Settings.adminPassword
            uoLatestUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The given name is written only when it is non-empty, so an empty string is never
            ' staged as an attribute value.
            If sFirstName <> "" Then uoLatestUser.Properties("givenname").Value = sFirstName

            uoLatestUser.Properties("SAMAccountName").Value = sUserName
            uoLatestUser.Properties("userPrincipalName").Value = sUserName + "@" + Settings.userDNSDomain


            Try
                uoLatestUser.CommitChanges()
            Catch noPermisos As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para crear el usuario " + noPermisos.Message)
            Catch nullex As ArgumentNullException
                MsgBox("Error al crear el nuevo usuario, los argumentos para crearlo no pueden ser Null " + nullex.Message)
            Catch formatex As FormatException
                MsgBox("Error al crear el nuevo usuario, El formato de los datos no es el adecuado " + formatex.Message)
            Catch ex As Exception
                MsgBox("Error al crear el usuario " + ex.Message)
            End Try



            Dim detContainer As DirectoryEntry
            detContainer = New DirectoryEntry

            'Find the newly created account to set password
            Dim Searcher As New DirectorySearcher(detContainer)
            ' This search uses a fresh entry with no credentials, so it binds as the running
            ' process and covers the default naming context. The account is looked up by the logon
            ' name, not by the cn it was created under.
            Searcher.Filter = "(&(objectClass=user)(SAMAccountName=" & EscapeLdapFilterValue(sUserName) & "))"
            Searcher.SearchScope = DirectoryServices.SearchScope.Subtree
            Dim sr As SearchResult = Searcher.FindOne()

            'Set password
            If (Not sr Is Nothing) Then
                Dim account As New DirectoryEntry(sr.Path)
                account.Username = Settings.adminLogon
                account.Password = Settings.adminPassword
                account.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                ' Invoke passes its arguments as an object array. ADSI SetPassword takes the
                ' single new password, so the array has one slot.
                Dim oParams(0) As Object
                oParams(0) = sPassword
                Try
                    ' A password rejected by the domain policy arrives wrapped in
                    ' TargetInvocationException, because the call goes through reflection-style
                    ' invocation. In that case the method calls GenericClass.RemoveFromOU with the
                    ' user name and the semicolon form of the OU.
                    account.Invoke("SetPassword", oParams)
                Catch TargetInvocationException As TargetInvocationException
                    GenericClass.RemoveFromOU(sUserName, addOU)
                    MsgBox("El usuario no cumple con los requisitos de seguridad para las contraseñas")

                End Try
                Try
                    ' The commit runs whether or not SetPassword succeeded. Each of its listed
                    ' failures only shows a message.
                    account.CommitChanges()
                Catch noPermisos As System.UnauthorizedAccessException
                    MsgBox("Error al crear usuario, No tiene permisos para establecer el password del nuevo usuario " + noPermisos.Message)
                Catch nul As ArgumentNullException
                    MsgBox("Error al crear usuario, El password para el nuevo usuario no puede ser nulo " + nul.Message)
                Catch format As FormatException
                    MsgBox("Error al crear usuario, el formato del password no es válido " + format.Message)
                End Try
                'Habilitar Usuario
                EnableAccount2(sUserName)

            End If

        Catch ex As Exception
            MsgBox("Error al crear el usuario " + ex.Message)
        End Try

    End Sub




    ''' <summary>
    ''' Clones a user into a new account named "Copia de " plus the source logon name. The clone
    ''' gets a random password, and each attribute is then copied in its own Try, so one failed
    ''' attribute does not stop the rest. The steps also copy the expiration, the disabled state,
    ''' profile, script and home paths, and group memberships other than the primary group. Errors
    ''' are gathered in change and written to the log at the end.
    ''' </summary>
    Public Shared Sub CopyUser(ByVal Usuario As String, ByVal OU_AC As String)
        Dim change As String = "-------Copiar Usuario-------"


        Dim nuevoLogin As String = "Copia de " + Usuario
        ' The prefix "Copia de " is 9 characters, so a source name of up to 11 characters fits in
        ' 20. For example, a 12-character name gives 21, and the copy is refused.
        If (nuevoLogin.Length > 20) Then
            MsgBox("No se puede copiar el usuario porque su nombre de Login no puede pasar de once caracteres")

        ElseIf (Not UserExists("Copia de " + Usuario)) Then
            ' Each copy gets a random password of its own, to be set with Reseteo Contraseña before
            ' its first logon.
            Dim clave(17) As Byte
            ' Eighteen random bytes encode to exactly 24 Base64 characters with no padding. With
            ' the fixed "Aa1." prefix, the password is 28 characters and always contains an
            ' uppercase letter, a lowercase letter, a digit and a symbol.
            Security.Cryptography.RandomNumberGenerator.Create().GetBytes(clave)
            CreateAdAccount2("Copia de " + Usuario, "Aa1." + Convert.ToBase64String(clave), "Copia de " + Usuario, OU_AC, "Copia de " + GetUserProperty(Usuario, "cn"))
            ' CreateAdAccount2 reports its errors only through message boxes. Existence is
            ' therefore checked again here, and the copy stops with a log entry when the account
            ' is missing.
            If Not UserExists("Copia de " + Usuario) Then
                change += vbNewLine + "Error: no se pudo crear el usuario Copia de " + Usuario
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", change, False, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                SetUserProperty("Copia de " + Usuario, "DisplayName", "Copia de" + GetUserProperty(Usuario, "DisplayName"))
            Catch ex As Exception
                MsgBox("Error al intentar asignar el nombre de display a la copia del usuario " + ex.Message)
            End Try

            Dim description As String
            description = GetUserProperty(Usuario, "description")
            ' Empty source values are skipped so that no attribute on the copy is written with an
            ' empty string. The same test guards each copied attribute below.
            If (description <> "") Then
                Try
                    SetUserProperty("Copia de " + Usuario, "description", description)
                Catch ex As Exception
                    MsgBox("Error al intentar asignar la descripción a la copia del usuario " + ex.Message)
                End Try
            End If

            Dim physicalDeliveryOfficeName As String
            physicalDeliveryOfficeName = GetUserProperty(Usuario, "physicalDeliveryOfficeName")
            If (physicalDeliveryOfficeName <> "") Then
                Try
                    SetUserProperty("Copia de " + Usuario, "physicalDeliveryOfficeName", physicalDeliveryOfficeName)
                Catch ex As Exception
                    MsgBox("Error al intentar asignar la oficina a la copia del usuario " + ex.Message)
                End Try
            End If

            Dim telephoneNumber As String
            telephoneNumber = GetUserProperty(Usuario, "telephoneNumber")
            If (telephoneNumber <> "") Then
                Try
                    SetUserProperty("Copia de " + Usuario, "telephoneNumber", telephoneNumber)
                Catch ex As Exception
                    MsgBox("Error al intentar asignar el teléfono a la copia del usuario " + ex.Message)
                End Try
            End If

            Dim wWWHomePage As String
            wWWHomePage = GetUserProperty(Usuario, "wWWHomePage")
            If (wWWHomePage <> "") Then
                Try
                    SetUserProperty("Copia de " + Usuario, "wWWHomePage", wWWHomePage)
                Catch ex As Exception
                    MsgBox("Error al intentar asignar la web a la copia del usuario " + ex.Message)
                End Try
            End If

            Try
                ' GetExpirationTime returns the Date default when it finds nothing or fails. The
                ' 1970 bound filters that default out, so only a real expiration is copied. The
                ' value read is passed to SetExpirationTime, which applies its own conversion to
                ' the start of the next UTC day.
                If (PasswordNeverExpires(getUserDirectoryEntry(Usuario))) AndAlso GetExpirationTime(Usuario) > #1/1/1970# Then
                    Dim fechaExpiracion As Date = GetExpirationTime(Usuario)
                    SetExpirationTime("Copia de " + Usuario, fechaExpiracion)

                End If

            Catch ex As Exception
                MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " + ex.Message)
                change += vbNewLine + "Error al establecer la fecha de expiración de la cuenta del usuario " + ex.Message
            End Try

            'Copiar si el usuario se encuentra habilitado o deshabilitado
            If (isDisabled(GetUserProperty(Usuario, "sAMAccountName"))) Then
                Try
                    GenericClass.DisableAccount("Copia de " + Usuario)
                Catch ex As Exception
                    MsgBox("Error al deshabilitar el usuario " + ex.Message)
                    change += vbNewLine + "Error: al deshabilitar el usuario " + ex.Message
                End Try
            End If

            'Establecemos que tenga que cambiar el password en el siguiente acceso
            change += vbNewLine + "El usuario tiene que cambiar el password en el siguiente acceso"
            Try
                ' In Active Directory, writing 0 to pwdLastSet forces a password change at the
                ' next logon. The random password therefore has to be replaced before the account
                ' is used.
                SetUserPropertyInt("Copia de " + Usuario, "pwdLastSet", 0)
            Catch ex As Exception
                MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + ex.Message)
                change += vbNewLine + "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + ex.Message
            End Try

            Dim ProfileP As String
            ProfileP = GetUserProperty(Usuario, "profilePath")
            Try
                If (ProfileP <> "") Then
                    SetUserProperty("Copia de " + Usuario, "profilePath", ProfileP)
                End If
            Catch ex As Exception
                MsgBox("Error al asignar la dirección del perfíl " + ex.Message)
                change += vbNewLine + "Error: al asignar la dirección del perfíl " + ex.Message
            End Try
            Dim ScriptP As String
            ScriptP = GetUserProperty(Usuario, "scriptPath")
            Try
                If (ScriptP <> "") Then
                    SetUserProperty("Copia de " + Usuario, "scriptPath", ScriptP)
                End If
            Catch ex As Exception
                MsgBox("Error al asignar la dirección del script " + ex.Message)
                change += vbNewLine + "Error al asignar la dirección del script " + ex.Message
            End Try
            ' Both home values are read first and then written in one Try. A failure on
            ' homeDirectory therefore also skips homeDrive.
            Dim HomeP As String
            Dim DireccionP As String
            HomeP = GetUserProperty(Usuario, "homeDirectory")
            DireccionP = GetUserProperty(Usuario, "homeDrive")

            Try
                If (HomeP <> "") Then
                    SetUserProperty("Copia de " + Usuario, "homeDirectory", HomeP)
                End If
                If (DireccionP <> "") Then
                    SetUserProperty("Copia de " + Usuario, "homeDrive", DireccionP)
                End If
            Catch ex As Exception
                MsgBox("Error al asignar la dirección de la home " + ex.Message)
                change += vbNewLine + "Error: al asignar la dirección de la home " + ex.Message
            End Try

            'Copiar el grupo primario que tiene asignado
            'el usuario

            Try
                Dim Primaryg As String
                Dim numeroID As String
                ' The primary group is resolved from primaryGroupID and skipped in the loop. In
                ' Active Directory, primary-group membership is held by that attribute and not by
                ' the group's member list, so the copy gets no primary group from this loop.
                numeroID = GetUserPropertyRefresh(Usuario, "primaryGroupID")
                Primaryg = GetPrimaryGroup(numeroID, Usuario)
                Dim groups() As String


                'añadir a los grupos
                'Listar los grupos
                groups = GetUserGroups(Usuario)

                If (groups.Count > 0) Then

                    For j As Integer = 0 To groups.Count - 1
                        If (groups(j) <> Primaryg) Then
                            ' Dn is computed before the Try so that the exception filter further
                            ' down can test it. When the group's DN comes back empty, any
                            ' exception is reported with the empty-group message instead of the
                            ' generic one.
                            Dim Dn As String = GenericClass.GetDN(groups(j))
                            Dim groupName As String = groups(j)
                            Dim mGroupMembers As New List(Of String)
                            mGroupMembers = groupClass.GetGroupMembers(groupName)

                            'insertamos el valor del nuevo usuario dentro de la lista
                            Try


                                ' The new member's DN is inserted at the index equal to the
                                ' current member count, which places it after the existing
                                ' members.
                                groupClass.SetGroupPropertyInsert(groupName, "member", GenericClass.GetDN("Copia de " + Usuario), mGroupMembers.Count)
                            Catch noPermisos As AccessViolationException
                                MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + groupName + " " + noPermisos.Message)
                                change += vbNewLine + "Error, por falta de permisos, al añadir el usuario al grupo " + groupName + " " + noPermisos.Message
                            Catch noPermisos As FieldAccessException
                                MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + groupName + " " + noPermisos.Message)
                                change += vbNewLine + "Error, por falta de permisos, al añadir el usuario al grupo " + groupName + " " + noPermisos.Message
                            Catch noPermisos As MemberAccessException
                                MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + noPermisos.Message)
                                change = change + vbNewLine + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + noPermisos.Message
                            Catch noPermisos As UnauthorizedAccessException
                                MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + noPermisos.Message)
                                change = change + vbNewLine + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + noPermisos.Message
                            Catch e As Exception When Dn = ""
                                MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " + e.Message)
                                change += vbNewLine + "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " + e.Message
                            Catch ex As Exception
                                MsgBox("Error al añadir el usuario al grupo " + groupName)
                                change += vbNewLine + "Error: al añadir el usuario al grupo " + groups(j) + ex.Message

                            End Try


                        End If
                    Next
                End If

            Catch ex As Exception
                MsgBox("Error al compiar los grupos de los que es miembro " + ex.Message)
            End Try

            ' Permission entries are copied last, once the account and its groups exist.
            MailClass.CopyAces(Usuario, "Copia de " + Usuario)

        Else
            MsgBox("El usuario Copia de " + Usuario + "ya existe")
        End If

        ' This final log entry is written on every path that does not leave through the earlier
        ' Exit Sub. That includes a refused name and an existing copy, so those cases are logged
        ' too.
        change = change + vbNewLine + "usuario copiado"
        GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", change, False, MessageBoxIcon.Information)

    End Sub


    'Cambiar el password a un usuario
    Public Shared Sub ChangePassword(ByVal sUserName As String, ByVal sPassword As String)
        ' The search runs under the admin credentials but with default authentication flags. The
        ' user entry found is then rebound with Secure and Delegation.
        Try
            Dim Usuario As New DirectoryEntry
            Usuario.Username = Settings.adminLogon
            Usuario.Password = Settings.adminPassword
            'Construir una búsqueda
            Dim Buscador As New DirectorySearcher
            Buscador.SearchRoot = Usuario
            Buscador.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(sUserName) & "))"
            Dim Salida As SearchResultCollection = Buscador.FindAll
            Dim ADuser As DirectoryEntry


            If (Salida.Count = 0) Then
                MsgBox("usuario no existe")

                Exit Sub
            End If

            ADuser = New DirectoryEntry(Salida.Item(0).Path)
            ADuser.Username = Settings.adminLogon
            ADuser.Password = Settings.adminPassword
            ADuser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim oParams(0) As Object
            oParams(0) = sPassword
            ' A policy rejection only shows a message, and CommitChanges still runs afterwards.
            Try
                ADuser.Invoke("SetPassword", oParams)
            Catch TargetInvocationException As TargetInvocationException
                MsgBox("La contraseña no cumple con los requisitos de seguridad")

            End Try
            Try
                ADuser.CommitChanges()
            Catch noPermisos As System.UnauthorizedAccessException
                MsgBox("Error actualizando el password del usuario, no tiene permisos para actulizar el password " + noPermisos.Message)
            Catch nul As ArgumentNullException
                MsgBox("Error actualizando el password del usuario, no se ha encontrado el usuario o no se ha introducido el nuevo password " + nul.Message)
            Catch format As FormatException
                MsgBox("Error actualizando el password del usuario " + format.Message)
            End Try

        Catch ex As Exception
            ' Any other error, such as a directory error, goes to the caller, which shows and logs it.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the user exists, the attribute has a value, and that value is a
    ''' single String. A multi-valued attribute yields an object array here, so it gives False.
    ''' </summary>
    Public Shared Function isUserPropertyString(ByVal UserName As String, ByVal UserProperty As String) As Boolean
        Dim Usuario As New DirectoryEntry
        Usuario.Username = Settings.adminLogon
        Usuario.Password = Settings.adminPassword
        Usuario.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        'Construct a search
        Dim Searcher As New DirectorySearcher(Usuario)
        Searcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        Searcher.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim Results As SearchResultCollection
        'Get the search results
        Results = Searcher.FindAll
        If Results.Count = 0 Then Return False
        Dim ADuser As DirectoryEntry

        ' This entry sets no credentials, so reading the attribute binds as the running process,
        ' unlike the search above.
        ADuser = New DirectoryEntry(Results.Item(0).Path)


        If (ADuser.Properties(UserProperty).Value Is Nothing) Then
            Return False
        End If

        'Si la propiedad existe mira si es un string

        Dim esString As Boolean

        ' If one of the listed exceptions is caught, esString keeps its default False, which is
        ' the value returned.
        Try
            esString = (ADuser.Properties(UserProperty).Value.GetType = GetType(String))
        Catch noPermisos As System.AccessViolationException
            MsgBox("No tienes permisos para acceder a la información que dice si el dato es un string " + noPermisos.Message)
        Catch canception As System.OperationCanceledException
            MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + canception.Message)
        Catch operation As System.Data.OperationAbortedException
            MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + operation.Message)
        Catch memory As System.OutOfMemoryException
            MsgBox("La memoria está totalmente ocupada " + memory.Message)
        Catch fieldaccess As System.FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato " + fieldaccess.Message)
        Catch missingfield As System.MissingFieldException
            MsgBox("Error al acceder a al ubicación física del dato, no existe " + missingfield.Message)
        End Try

        Return esString
    End Function

    ''' <summary>
    ''' Escapes the filter-special characters in a single pass, one character at a time. A backslash
    ''' added by one escape is therefore never escaped again, whatever the order of the cases. For
    ''' example, x\y) becomes x\5cy\29.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
