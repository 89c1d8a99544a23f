' Creates, copies and looks up Active Directory computer and account objects over LDAP, binding
' with the admin logon, password, server name and root held in Settings. CopyComputer drives the
' main flow: it derives the copy's name, calls CreateComputer to add the object under the given
' unit, then checks ComputerExists before copying the description, non-primary group memberships,
' managedBy and ACEs. Along the way it builds up a log text, which it writes at the end.
' SearchByNamePrefix and GetDateProperty run subtree searches from a credentialed DirectoryEntry
' and dispose the searcher, result collection and entry before returning. Most failures are shown
' in message boxes rather than rethrown, so callers receive empty lists, default values or
' silently incomplete copies.
Imports System.DirectoryServices

Partial Public Class GenericClass
    ''' <summary>
    ''' Adds a Computer object named "CN=Name" under the unit whose distinguished name is OU, on the
    ''' server in Settings, and commits it. Every error is reported in a message box and swallowed,
    ''' so a caller learns of failure only by checking afterwards whether the object exists, as
    ''' CopyComputer does.
    ''' </summary>
    Public Shared Sub CreateComputer(ByVal Name As String, ByVal OU As String)
        Try
            Dim temp() As String = OU.Split(","c)
            Dim Ruta = temp(0)
            For i = 1 To temp.Length - 1
                Ruta = Ruta + ";" + temp(i)
            Next
            Dim newOU As New System.DirectoryServices.DirectoryEntry()
            ' OU is appended as-is to the LDAP path, so it must be a full distinguished name.
            ' Secure with Delegation makes the bind use the admin credentials from Settings.
            Dim baseOU As New DirectoryEntry("LDAP://" + Settings.ldapServerName + "/" + OU)
            baseOU.Username = Settings.adminLogon
            baseOU.Password = Settings.adminPassword
            baseOU.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Children.Add only builds the object in memory; nothing reaches the directory until
            ' CommitChanges, so the account name set next goes out in the same create request.
            Dim equipo As DirectoryEntry = baseOU.Children.Add("CN=" + Name, "Computer")
            ' The trailing "$" follows the sAMAccountName form of computer accounts, and it is the
            ' form CopyComputer later uses to address the copy.
            equipo.Properties("SAMAccountName").Value = Name + "$"

            ' Only these three error types get their own message. Any other failure, including a
            ' unit that is not found, goes to the outer handler, which shows its message.
            Try
                equipo.CommitChanges()
            Catch ex As UnauthorizedAccessException
                MsgBox("Error al crear un nuevo equipo, no posee permisos para crear nuevos equipos " + ex.Message)
            Catch ex As FormatException
                MsgBox("Error al crear un nuevo equipo, uno o varios de los argumetos poseen un formato no válido " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al crear un nuevo equipo, uno o varios de los argumetos es nulo " + ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Error al crear un nuevo equipo " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Computer is expected to be the account name with its trailing "$", which is stripped here.
    ''' For example, "PC01$" gives "PC01" and then "Copia de PC01" (13 characters). The prefix is 9
    ''' characters, so the 20-character limit leaves room for source names of up to 11 characters.
    ''' </summary>
    Public Shared Sub CopyComputer(ByVal Computer As String, ByVal OU_AC As String)
        Dim LogCopiar As String = "-------Copiar Equipo-------"

        ' An empty Computer gives a length of -1, and Left then throws ArgumentException before
        ' any check runs.
        Dim Nombre As String = Microsoft.VisualBasic.Left(Computer, Computer.Length - 1)
        Dim NameComputer As String = "Copia de " + Nombre
        If NameComputer.Length > 20 Then
            MsgBox("No se puede copiar el usuario porque su nombre de Login no puede pasar de once caracteres")
        ElseIf ComputerExists(NameComputer) Then
            MsgBox("El equipo " + NameComputer + "ya existe")
        Else
            ' CreateComputer never throws, so existence is checked again. On failure the log is
            ' written here and the sub exits, which skips the log write at the end.
            CreateComputer(NameComputer, OU_AC)
            If Not ComputerExists(NameComputer) Then
                MsgBox("No se pudo crear el equipo " + NameComputer)
                LogCopiar += vbNewLine + "Error: no se pudo crear el equipo " + NameComputer
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", LogCopiar, False, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' From here the copy is addressed by its account name with "$", the same form as
            ' Computer, so both go to the same helper calls.
            NameComputer = NameComputer + "$"

            'copiar description
            Try
                ' Each copy step has its own Try, so a failed step does not stop the steps after
                ' it. The description is copied only when the source has a non-empty one.
                Dim Users_Properties_1 As String = GetComputerProperty(Computer, "Description")
                If Not Users_Properties_1 = "" Then
                    SetComputerProperty(NameComputer, "Description", Users_Properties_1)
                End If
            Catch ex As Exception
                MsgBox("Error al intentar asignar la descripción a la copia del equipo " + ex.Message)
            End Try

            'Copiar grupos
            Try
                Dim primaryGroup As String
                ' The primary group is resolved and skipped in the loop. Primary membership is
                ' held in primaryGroupID rather than in the group's member attribute, so it is not
                ' added through member.
                Dim primaryGroupID As String = GetComputerPropertyRefresh(Computer, "primaryGroupID")

                primaryGroup = UserClass.GetPrimaryGroup(primaryGroupID, Computer)
                Dim computerGroups As List(Of String)
                computerGroups = GetComputerGroups(Computer)

                If computerGroups.Count > 0 Then
                    For i As Integer = 0 To computerGroups.Count - 1
                        If Not computerGroups(i) = primaryGroup Then
                            ' groupDN is used only by the When filter below. An add failure is
                            ' reported as an empty-group error only when GetDN returned an empty
                            ' string for the group.
                            Dim groupDN As String = GetDN(computerGroups(i))
                            Dim grupo As String = computerGroups(i)
                            Dim groupMembers As List(Of String) = New List(Of String)

                            groupMembers = groupClass.GetGroupMembers(grupo)

                            '-------------------------------------------grupos-------------------------------------------
                            Try
                                ' The new computer's distinguished name is inserted into the
                                ' group's member attribute. The group's current member count is
                                ' passed, as text, as the last argument.
                                groupClass.SetGroupPropertyInsert(grupo, "member", GetDN(NameComputer), CStr(groupMembers.Count))
                            Catch ex As AccessViolationException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " + grupo + " " + ex.Message)
                                LogCopiar += vbNewLine + "Error, por falta de permisos, al añadir el equipo al grupo " + grupo + " " + ex.Message
                            Catch ex As FieldAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " + grupo + " " + ex.Message)
                                LogCopiar += vbNewLine + "Error, por falta de permisos, al añadir el equipo al grupo " + grupo + " " + ex.Message
                            Catch ex As MemberAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo" + ex.Message)
                                LogCopiar += vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo" + ex.Message
                            Catch ex As UnauthorizedAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo" + ex.Message)
                                LogCopiar += vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo" + ex.Message
                            Catch ex As Exception When groupDN = ""
                                MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " + ex.Message)
                                LogCopiar += vbNewLine + "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " + ex.Message
                            Catch ex As Exception
                                MsgBox("Error al añadir el equipo al grupo " + grupo)
                                LogCopiar += vbNewLine + "Error: al añadir el equipo al grupo " + computerGroups.Item(i) + ex.Message
                            End Try
                            '-------------------------------------------Grupos-------------------------------------------
                        End If
                    Next


                End If

            Catch ex As Exception
                ' A failure while reading the primary group or the group list abandons all group
                ' copying, but the copy continues with managedBy and the ACEs.
                MsgBox("Error al compiar los grupos de los que es miembro " + ex.Message)
            End Try

            'administrador del equipo

            '-------------------------------------------administrador-------------------------------------------

            Try
                ' managedBy is read twice, once to test for empty and once for the value. It is
                ' copied only when the source has a manager.
                If Not GetComputerProperty(Computer, "managedBy") = "" Then SetComputerProperty(NameComputer, "managedBy", GetComputerProperty(Computer, "managedBy"))
            Catch ex As Exception
                MsgBox("Error al establecer el administrador del equipo " + ex.Message)
                LogCopiar += vbNewLine + "Error: al establecer el administrador del equipo " + ex.Message
            End Try
            ' CopyAces runs outside any Try here, so an exception from it leaves CopyComputer
            ' before the success line and the final log write.
            MailClass.CopyAces(Computer, NameComputer)
            LogCopiar += vbNewLine + "equipo copiado"
        End If
        ' The log is written in every branch, including when the copy was refused above.
        GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", LogCopiar, False, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Returns the sAMAccountName of each object of class tipo whose sAMAccountName, cn,
    ''' displayName or givenName starts with ToSearch. Only ToSearch is escaped; tipo goes into the
    ''' filter unchanged, so it must be a plain objectClass value. If nothing matches, the list is
    ''' empty.
    ''' </summary>
    Public Shared Function SearchByNamePrefix(ByVal ToSearch As String, ByVal tipo As String) As List(Of String)
        Dim accountNames As New List(Of String)
        Dim DirEntry As New System.DirectoryServices.DirectoryEntry()
        DirEntry.Username = Settings.adminLogon
        DirEntry.Password = Settings.adminPassword
        DirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mySearcher As New System.DirectoryServices.DirectorySearcher(DirEntry)
        ' Escaping makes characters such as "*", "(" and ")" in the input match literally, so the
        ' trailing "*" added below is the only wildcard. For example, "PC" yields
        ' "(sAMAccountName=PC*)".
        Dim searchValue As String = EscapeLdapFilterValue(ToSearch)
        mySearcher.Filter = "(&(objectClass=" + tipo + ")(|(sAMAccountName=" + searchValue + "*)(|(cn=" + searchValue + "*)(displayName=" + searchValue + "*)(givenName=" + searchValue + "*))))"
        mySearcher.SearchScope = System.DirectoryServices.SearchScope.Subtree
        Dim resultCollection As System.DirectoryServices.SearchResultCollection
        Dim result As System.DirectoryServices.SearchResult
        ' FindAll is outside the Try, so directory errors reach the caller and the Dispose calls
        ' below are skipped.
        resultCollection = mySearcher.FindAll()
        If Not resultCollection.Count = 0 Then
            ' One Try wraps the whole loop, so a caught error stops collecting at that result. The
            ' names gathered before it are still returned.
            Try
                For i As Integer = 0 To resultCollection.Count - 1
                    result = resultCollection(i)
                    accountNames.Add(result.GetDirectoryEntry().Properties("sAMAccountName").Value.ToString())
                Next

            Catch ex As FormatException
                MsgBox("Error de formato del dato que se quiere obtener  " + ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " + ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try

        End If
        ' The results, searcher and root entry are disposed in reverse order of creation before
        ' the list is returned.
        resultCollection.Dispose()
        mySearcher.Dispose()
        DirEntry.Dispose()
        Return accountNames
    End Function

    ''' <summary>
    ''' Reads UserProperty from the first object whose sAMAccountName equals UserName anywhere in
    ''' the subtree and converts it with CDate. When no account matches, the property is empty or a
    ''' listed exception is caught, the result is the default Date, so callers cannot tell these
    ''' cases apart.
    ''' </summary>
    Public Shared Function GetDateProperty(ByVal UserName As String, ByVal UserProperty As String) As Date
        Dim DirEntry As New System.DirectoryServices.DirectoryEntry()
        DirEntry.Username = Settings.adminLogon
        DirEntry.Password = Settings.adminPassword
        DirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mySearcher As New System.DirectoryServices.DirectorySearcher(DirEntry)
        mySearcher.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = System.DirectoryServices.SearchScope.Subtree
        Dim resultCollection As System.DirectoryServices.SearchResultCollection
        Dim result As System.DirectoryServices.SearchResult
        resultCollection = mySearcher.FindAll()

        ' This early return sits before the Try, so it has to dispose the three objects itself,
        ' because the Finally below does not cover it.
        If resultCollection.Count = 0 Then
            resultCollection.Dispose()
            mySearcher.Dispose()
            DirEntry.Dispose()
            Return Nothing
        End If

        result = resultCollection.Item(0)
        Try
            ' GetDirectoryEntry is called once for the check and again for the value, so each
            ' result is bound twice.
            If Not result.GetDirectoryEntry().Properties(UserProperty).Value Is Nothing Then

                Return CDate(result.GetDirectoryEntry().Properties(UserProperty).Value)
            Else
                Return Nothing
            End If

        Catch ex As FormatException
            MsgBox("Error al obtener el valor del atributo del equipo, Error de formato del objeto del tipo dato a obtener de  " + UserName + ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder al tipo dato a obtener de " + UserName + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
        Finally
            resultCollection.Dispose()
            mySearcher.Dispose()
            DirEntry.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Builds an entry for ADRoot on the configured server with the admin credentials. Unlike the
    ''' other methods it leaves AuthenticationType at its default. The caller owns the returned
    ''' entry and must dispose it. The bind happens on first use rather than here, so errors usually
    ''' surface in the caller. If one of the listed exceptions is caught, the function returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetDirectoryEntry() As DirectoryEntry
        Try
            Dim directory As New DirectoryEntry()
            directory.Path = "LDAP://" + Settings.ldapServerName + "/" + Settings.ADRoot
            directory.Username = Settings.adminLogon
            directory.Password = Settings.adminPassword
            Return directory
        Catch ex As FormatException
            MsgBox("Error de formato del acceso al directorio activo  " + ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error del acceso al directorio activo, No tienes permisos para acceder al directorio activo " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error del acceso al directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error del acceso al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Error del acceso al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error del acceso al directorio activo, La memoria está totalmente ocupada " + ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error del acceso al directorio activo, Error al acceder a al ubicación física del dato " + ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error del acceso al directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try

    End Function

End Class
