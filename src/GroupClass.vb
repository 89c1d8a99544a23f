' Manages directory groups over LDAP through System.DirectoryServices: finding them, reading and
' writing their attributes, creating and copying them, and adding or removing members. There are
' no fields. Each method opens its own DirectoryEntry, mostly with Settings.adminLogon and
' Settings.adminPassword under Secure and Delegation authentication, and runs a new
' DirectorySearcher whose filter values pass through EscapeFilterValue. Most methods match groups
' by sAMAccountName; the existence, address, add, remove and GetGrouplogonNCN paths match by cn,
' and GetGrouplogonN matches by DN. The exceptions each method lists are shown with MsgBox and not
' rethrown, so those failures come back as Nothing, sentinel text or default values.
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports System.Data
Imports System.Linq
''' <summary>
''' groupClass holds only Shared methods and no fields, so every call is independent and callers use
''' groupClass.Method directly without creating an instance.
''' </summary>
Public Class groupClass


    ''' <summary>
    ''' Metodo que nos sirve para saber si un grupo existe o no
    ''' </summary>
    ''' <param name="GroupName">Nombres de grupo que estamos buscando</param>
    ''' <returns>Devuelve un boolean indicando si el grupo existe o no</returns>
    ''' <remarks>Utilizaremos este metodo antes de crear un grupo para ver si ya existe el grupo que pretendemos crear</remarks>
    Public Shared Function GroupExists(ByVal GroupName As String) As Boolean

        ' Returns True when at least one object of class group has the given cn anywhere under the
        ' search root. The match is on cn, so a group whose sAMAccountName differs from its cn is
        ' found only by its cn. This entry gets credentials but no Path, so the search is not
        ' rooted at Settings.ldapServerName/Settings.ADRoot the way searches built on
        ' GetDirectoryEntry are.
        Dim Entry_d As New DirectoryEntry()

        Entry_d.Username = Settings.adminLogon
        Entry_d.Password = Settings.adminPassword
        Entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As DirectorySearcher = New DirectorySearcher()
        searcher.SearchRoot = Entry_d
        ' The name is escaped before it goes between cn= and the closing parentheses. For example,
        ' Ventas (norte) becomes Ventas \28norte\29, so the parentheses are matched literally
        ' rather than closing the filter term early.
        searcher.Filter = "(&(objectClass=group) (cn=" + EscapeFilterValue(GroupName) + "))"

        Try
            ' Only Count is read, so one match or several give the same True.
            Dim results As SearchResultCollection = searcher.FindAll()
            If results.Count = 0 Then
                Return False
            End If
            Return True

        Catch Exp As System.FormatException

            ' When one of the listed exceptions is caught, the message is shown and control falls
            ' out of the Try to End Function without a Return, so the function yields the Boolean
            ' default False. A caller therefore cannot tell a failed search from a missing group.
            ' Exception types not listed here propagate to the caller.
            MsgBox("Error al buscar un grupo, Error de formato al buscar en el directorio activo al grupo  " & GroupName & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al buscar un grupo, No tienes permisos para buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al buscar un grupo, Se ha intentado obtener un dato con un índice fuera de rango al buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al buscar un grupo, Se está intentando obtener un dato involucrado en una operación cancelada al buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al buscar un grupo, Se está intentando obtener un dato involucrado en una operación abortada al buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al buscar un grupo, La memoria está totalmente ocupada al buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al buscar un grupo, Error al acceder a al ubicación física del dato al buscar en el directorio activo al grupo " & GroupName & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al buscar un grupo, Error al acceder a al ubicación física del dato, no existe al buscar en el directorio activo al grupo " & GroupName & Exp.Message)
        End Try

    End Function

    ''' <summary>
    ''' Funcion para obtener la información del usuario de un directorio acrivo
    ''' </summary>
    ''' <returns>Entrada de directorio LDAP que nos identifica el usuario</returns>
    ''' <remarks>Nos permite acceder a la información del directorio activo sin tener que estar codificando LDAP repetidamente</remarks>
    Public Shared Function GetDirectoryEntry() As DirectoryEntry

        Try
            ' The result starts as Nothing, so if a listed exception is caught before the final
            ' assignment, the caller receives Nothing and must check for it before using the
            ' entry.
            GetDirectoryEntry = Nothing

            Dim dirEntry As New DirectoryEntry

            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            dirEntry.Path = "LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot

            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' getGroupadress uses this entry as its search root, so its searches are limited to
            ' the Settings.ADRoot subtree.
            GetDirectoryEntry = dirEntry

        Catch Exp As System.FormatException

            MsgBox("Error al acceder al directorio activo, Error de formato del directorio activo  " & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder al directorio activo, No tienes permisos para acceder al directorio activo " & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder al directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " & Exp.Message)

        End Try
    End Function

    ''' <summary>
    ''' Funcion para crear un nuevo grupo
    ''' </summary>
    ''' <param name="sGroupName">Nombre del grupo que esta en Login desde Windows 2000</param>
    ''' <param name="GroupDomain">Dominio del grupo.</param>
    ''' <param name="GroupType">distrubición o seguridad</param>
    ''' <remarks>Utilizaremos
    ''' para crear los nuevos grupos del directorio activo
    ''' </remarks>
    Public Shared Sub CreateGroup(ByVal sGroupName As String, ByVal GroupDomain As String, ByVal GroupType As String, ByVal OU_AC As String)
        Try

            Dim returnGroup As DirectoryEntry

            Dim SplitOU() As String = OU_AC.Split(","c)

            Dim entryParent As New System.DirectoryServices.DirectoryEntry
            Dim Entry_p As DirectoryEntry
            Entry_p = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & OU_AC)
            Entry_p.Username = Settings.adminLogon
            Entry_p.Password = Settings.adminPassword
            Entry_p.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

            ' Children.Add only creates the object in the local cache, with relative name
            ' CN=sGroupName and class group. Nothing reaches the directory until CommitChanges, so
            ' all the attributes set below go to the server in one write.
            returnGroup = Entry_p.Children.Add("CN=" & sGroupName, "group")

            ' sAMAccountName gets the same text as the cn, which lets the sAMAccountName-based
            ' methods of this class, such as GetGroupProperty and SetGroupPropertyInsert, find the
            ' new group by the name CreateGroup was given.
            returnGroup.Properties("sAMAccountName").Value = sGroupName

            ' groupType combines a scope value with an optional high bit. Local gives 4, Global
            ' gives 2 and any other GroupDomain text gives 8. A GroupType of exactly Security adds
            ' &H80000000, so Security plus Global writes &H80000002. Any other GroupType takes the
            ' later branches, which write the scope value alone. In VB these high-bit hex literals
            ' are negative Integers; &H80000002 is -2147483646, and that decimal text is what
            ' GetGroupProperty later returns.
            If GroupType = "Security" Then
                If GroupDomain = "Local" Then
                    returnGroup.Properties("groupType").Value = &H80000004
                ElseIf GroupDomain = "Global" Then
                    returnGroup.Properties("groupType").Value = &H80000002
                Else : returnGroup.Properties("groupType").Value = &H80000008
                End If
            ElseIf GroupDomain = "Global" Then
                returnGroup.Properties("groupType").Value = &H2
            ElseIf GroupDomain = "Local" Then
                returnGroup.Properties("groupType").Value = &H4
            Else : returnGroup.Properties("groupType").Value = &H8
            End If

            ' displayName is added as a value rather than assigned; on a newly created object this
            ' leaves it holding the single value sGroupName.
            returnGroup.Properties("displayName").Add(sGroupName)

            ' The inner handlers report three kinds of failure from the write. Every other
            ' exception, from the write or from the setup steps above, reaches the outer Catch,
            ' which shows only its message. CreateGroup therefore does not rethrow, and callers
            ' such as CopyGroup carry on without knowing whether the group now exists.
            Try
                returnGroup.CommitChanges()
            Catch exp As System.UnauthorizedAccessException
                MsgBox("Error al crear el nuevo grupo, no tiene permisos para crear nuevos grupos " & exp.Message)

            Catch exp As System.FormatException
                MsgBox("Error al crear el nuevo grupo, uno o varios de los atributos no tiene un formato válido " & exp.Message)

            Catch exp As System.ArgumentNullException
                MsgBox("Error al crear el nuevo grupo, algún atributo es nulo " & exp.Message)
            End Try
        Catch exp As Exception
            MsgBox(exp.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Metodo que nos permitirá obtener la dirección de un grupo
    ''' </summary>
    ''' <param name="GroupName">Login del grupo </param>
    ''' <returns>Devuelve un string con la dirección del grupo</returns>
    Public Shared Function getGroupadress(ByVal GroupName As String) As String

        ' The search is rooted at the entry from GetDirectoryEntry, that is
        ' Settings.ldapServerName/Settings.ADRoot, unlike GroupExists, which sets no Path.
        Dim Entry_d As DirectoryEntry = GetDirectoryEntry()
        Entry_d.Username = Settings.adminLogon
        Entry_d.Password = Settings.adminPassword
        Entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As DirectorySearcher = New DirectorySearcher()
        searcher.SearchRoot = Entry_d
        ' Like GroupExists, this matches on cn. FindOne takes the first match, so when several
        ' groups share a cn only one address is returned.
        searcher.Filter = "(&(objectClass=group) (cn=" + EscapeFilterValue(GroupName) + "))"
        Dim adress As String

        Dim value As SearchResult = searcher.FindOne()
        ' A missing group yields the Spanish text no existe el grupo, not Nothing or an empty
        ' string, so callers must compare with that literal. A caught exception below yields
        ' Nothing instead.
        If value Is Nothing Then
            Return "no existe el grupo"
        Else
            Try

                Dim valus As DirectoryEntry = New DirectoryEntry(value.Path)
                ' canonicalName is a value the directory computes on request and is not loaded by
                ' a plain bind, so RefreshCache must name it before the Properties read. The
                ' result is the domain's DNS name followed by each container down to the object,
                ' separated by slashes. This entry is built from the path alone with no
                ' credentials, so it binds as the current process user.
                valus.RefreshCache(New String() {"canonicalName"})
                adress = valus.Properties("canonicalName").Value.ToString()

                getGroupadress = adress
                Return adress

            Catch Exp As System.FormatException

                MsgBox("Error al acceder al nombre canónico del grupo, Error de formato al buscar en el directorio activo la dirección del grupo  " & GroupName & Exp.Message)

            Catch Exp As System.AccessViolationException

                MsgBox("Error al acceder al nombre canónico del grupo, No tienes permisos para buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.ArgumentOutOfRangeException

                MsgBox("Error al acceder al nombre canónico del grupo, Se ha intentado obtener un dato con un índice fuera de rango al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.OperationCanceledException

                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación cancelada al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.Data.OperationAbortedException

                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación abortada al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.OutOfMemoryException

                MsgBox("Error al acceder al nombre canónico del grupo, La memoria está totalmente ocupada al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.FieldAccessException

                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            Catch Exp As System.MissingFieldException

                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato, no existe al buscar en el directorio activo la dirección del grupo " & GroupName & Exp.Message)

            End Try

        End If

    End Function

  
    ''' <summary>
    ''' Metodo para copiar grupos
    ''' </summary>
    ''' <param name="Grupo"></param>
    ''' <param name="Actual_OU"></param>
    Public Shared Sub CopyGroup(ByVal Grupo As String, ByVal Actual_OU As String)

        ' registreUsr collects the log text across all steps. Each failure appends a line
        ' beginning with Error, and the whole text is written once by GenericClass.Log at the end,
        ' including when steps failed.
        Dim registreUsr As String = "-------Copiar grupo-------"

        'Comprobar que el nombre del grupo que vamos a copiar no es superior a 20 caracteres
        Dim Group_CopyName As String = "Copia de " & Grupo
        ' Copia de has 9 characters, so the source name may have at most 11. An 11-character name
        ' gives 20 and passes; a 12-character name gives 21 and stops the copy before anything is
        ' written. The same text becomes both the cn and the sAMAccountName in CreateGroup.
        If Group_CopyName.Length > 20 Then
            MsgBox("No se puede copiar el grupo porque su nombre de Login no puede pasar de once caracteres")
            Exit Sub
        End If

        'Comporobar que el nombre del grupo que vamos a copiar no existe previamente
        If GroupExists("Copia de " & Grupo) = True Then
            ' GroupExists matches on cn and CreateGroup uses the copy name as the cn, so this
            ' check finds an earlier copy made by this method and returns before creating
            ' anything.
            MsgBox("Copia de " & Grupo & "ya existe")
            Exit Sub
        End If

        ' groupType comes back as the decimal text of a signed 32-bit value, for example
        ' -2147483646 for the value CreateGroup writes for Global plus Security. VB compares that
        ' string numerically with each hex literal below. Each branch passes CreateGroup the scope
        ' and kind that make it write the same value, so the copy keeps the source's type. A value
        ' matching no branch creates no group.
        Dim Group_Type As String = GetGroupProperty(Grupo, "groupType")

        If Group_Type = &H80000004 Then
            CreateGroup(Group_CopyName, "Local", "Security", Actual_OU)
        ElseIf Group_Type = &H4 Then
            CreateGroup(Group_CopyName, "Local", "Distribution", Actual_OU)
        ElseIf Group_Type = &H80000002 Then
            CreateGroup(Group_CopyName, "Global", "Security", Actual_OU)
        ElseIf Group_Type = &H2 Then
            CreateGroup(Group_CopyName, "Global", "Distribution", Actual_OU)
        ElseIf Group_Type = &H80000008 Then
            ' CreateGroup never tests for Universal. Any scope text other than Local or Global
            ' reaches its last Else, so this call and the next write &H80000008 and &H8
            ' respectively.
            CreateGroup(Group_CopyName, "Universal", "Security", Actual_OU)
        ElseIf Group_Type = &H8 Then
            CreateGroup(Group_CopyName, "Usniversal", "Distribution", Actual_OU)

        End If

        'Copiaremos la descripción del grupo
        Try
            ' CreateGroup reports its own failures without throwing, so this step and every later
            ' one run even when the copy was not created. In that case the Set methods find no
            ' group named Group_CopyName and show their own messages. The description is copied
            ' only when the source has a non-empty one.
            Dim Group_Description As String = GetGroupProperty(Grupo, "description")
            If Group_Description <> "" Then
                SetGroupProperty(Group_CopyName, "description", Group_Description)
            End If

        Catch exp As Exception
            MsgBox("Error al asignar la descripción al grupo " + exp.Message)
            registreUsr = registreUsr + vbCrLf + "Error: al asignar la descripción al grupo " & exp.Message

        End Try

        'Una vez que hemos terminado la parte de crear el nuevo grupo procedemos a copiar los datos
        'Obtener la lista de miembros del grupo a copiar
        If (Not IsNothing(GetGroupPropertyObject(Grupo, "member"))) Then
            ' member comes back in one of three shapes. It is Nothing when the source has no
            ' members, and the whole block is then skipped. It is a single String when there is
            ' exactly one member, and an Object array when there are several. This type test
            ' chooses between the per-value loop and the single replace. Each call to
            ' GetGroupPropertyObject runs a new search.
            If (GetGroupPropertyObject(Grupo, "member").GetType <> GetType(String)) Then

                Dim list_MemberArray As Object() = GetGroupPropertyObject(Grupo, "member")
                For i1 As Integer = 0 To (list_MemberArray.Count - 1)
                    Try
                        ' Each DN is appended to the copy's member attribute in a separate write,
                        ' so one rejected member fails alone and the rest still go in. i1 is
                        ' passed as indice, but SetGroupPropertyInsert places the value at the end
                        ' whatever indice holds.
                        SetGroupPropertyInsert(Group_CopyName, "member", list_MemberArray(i1).ToString, i1)

                    Catch exp As Exception
                        MsgBox("Error al introducir el miembro " + list_MemberArray(i1).ToString + " al grupo " & exp.Message)
                        registreUsr = registreUsr & vbCrLf & "Error: al introducir el miembro " & list_MemberArray(i1).ToString & " al grupo " & exp.Message

                    End Try
                Next

            Else
                Try
                    ' With one member, SetGroupProperty replaces the whole member value of the
                    ' new, empty group with that single DN. The returned Object is converted to
                    ' the String parameter.
                    SetGroupProperty(Group_CopyName, "member", GetGroupPropertyObject(Grupo, "member"))
                Catch exp As Exception
                    MsgBox("Error al introducir el miembro al grupo " & exp.Message)
                    registreUsr = registreUsr & vbCrLf & "Error: al introducir el miembro al grupo " & exp.Message

                End Try


            End If
        End If

        'Segunda copia Insertaremos el grupo en los grupos de los que es miembro
        Try
            ' Second step: the copy is made a member of every group that directly contains the
            ' source, as listed by GetGroupGroups by sAMAccountName.
            registreUsr = registreUsr & vbCrLf & "cambios en los grupos de los que es miembro el grupo"

            Dim Groups_ThisGroup_IsMember_of As List(Of String) = GetGroupGroups(Grupo)
            If Groups_ThisGroup_IsMember_of.Count > 0 Then
                For i1 As Integer = 0 To Groups_ThisGroup_IsMember_of.Count - 1

                    'insertamos el usuario copiado en cada uno de los grupos
                    Dim Nombre As String = GenericClass.GetDN(Groups_ThisGroup_IsMember_of(i1))
                    ' Nombre is used only in the generic handler below, where it selects between
                    ' the empty-name message and the general one. GroupMembers is fetched only for
                    ' its Count, which is passed as indice. With 5 current members, for example,
                    ' the copy is appended as the sixth value.
                    Dim NameGroup As String = Groups_ThisGroup_IsMember_of(i1)
                    Dim GroupMembers As New List(Of String)
                    GroupMembers = GetGroupMembers(NameGroup)
                    Try
                        ' The value GenericClass.GetDN returns for the copy's name is appended to
                        ' this parent group's member list. Failures are reported per parent group,
                        ' so the loop goes on to the next one.
                        SetGroupPropertyInsert(NameGroup, "member", GenericClass.GetDN(Group_CopyName), GroupMembers.Count)
                    Catch exp As System.AccessViolationException
                        MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & NameGroup & " " & exp.Message)
                        registreUsr = registreUsr + vbCrLf + "Error, por falta de permisos, al añadir el usuario al grupo " & NameGroup & " " & exp.Message

                    Catch exp As System.FieldAccessException
                        MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & NameGroup & " " & exp.Message)
                        registreUsr = registreUsr + vbCrLf + "Error, por falta de permisos, al añadir el usuario al grupo " & NameGroup & " " & exp.Message

                    Catch exp As System.MemberAccessException
                        MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & exp.Message)
                        registreUsr = registreUsr + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & exp.Message

                    Catch exp As System.UnauthorizedAccessException
                        MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & exp.Message)
                        registreUsr = registreUsr + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & exp.Message

                    Catch exp As System.Exception
                        If (Nombre = "") Then
                            MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " & exp.Message)
                            registreUsr = registreUsr + vbCrLf + "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " & exp.Message
                        Else
                            MsgBox("Error al añadir el usuario al grupo " & NameGroup)
                            registreUsr = registreUsr & vbCrLf & "Error: al añadir el usuario al grupo " & Groups_ThisGroup_IsMember_of(i1) & exp.Message
                        End If

                    End Try

                Next

            End If
        Catch exp As Exception
            ' This outer handler catches failures outside the per-group handlers, including those
            ' raised by GetGroupGroups itself, so the managedBy step still runs.
            MsgBox("Error al copiar los grupos de los que es miembro " & exp.Message)
            registreUsr = registreUsr & vbCrLf & "Error al copiar los grupos de los que es miembro " & exp.Message
        End Try

        'Tercera copia del grupo que vamos a copiar, si existe el grupo al que se administra le asignaremos el nuevo grupo a administrar
        Try
            ' managedBy is copied as is when the source has a non-empty value. GetGroupProperty is
            ' called twice, once to test the value and once to read it, and each call runs a new
            ' search.
            If (GetGroupProperty(Grupo, "managedBy") <> "") Then
                SetGroupProperty(Group_CopyName, "managedBy", GetGroupProperty(Grupo, "managedBy"))
            End If

        Catch exp As Exception
            MsgBox("Error al establecer el administrador del grupo " & exp.Message)
            registreUsr = registreUsr & vbCrLf & "Error: al establecer el administrador del grupo " & exp.Message

        End Try

        'Copiar roles de ACE
        MailClass.CopyAces(Grupo, Group_CopyName)

        'Escritura del archivo LOG
        registreUsr = registreUsr & vbCrLf & "usuario copiado"
        ' The log goes to a Log path under the application's folder. The text always ends with
        ' usuario copiado, even when earlier steps added Error lines, so those lines must be read
        ' to know whether the copy is complete. MailClass.CopyAces runs outside any Try, so an
        ' exception from it skips this write and propagates to the caller.
        GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", registreUsr, False, MessageBoxIcon.Information)

    End Sub


    ''' <summary>
    ''' Funcion para obtener la lista de todos los grupos del directorio
    ''' </summary>
    ''' <returns>Nos devuelve una lista con los nombres de login de todos los grupos que hay en el directorio</returns>
    ''' <remarks>Nos sirve para obtener los nombres de login de todos los grupos del directorio, </remarks>
    Public Shared Function GetGroupList() As IList(Of String)

        ' Returns the sAMAccountName of every group in the subtree under this entry's default
        ' root. The list is new on every call, and it is empty, not Nothing, when no group
        ' matches.
        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry)
        searcher.Filter = "(&(objectClass=group))"
        searcher.SearchScope = SearchScope.Subtree
        ' A paged search returns every group, not only the server's first page of results.
        searcher.PageSize = 1000

        Dim results As SearchResultCollection = searcher.FindAll()
        GetGroupList = New List(Of String)
        Dim strNombre As String
        Dim srGroup As SearchResult
        Dim entryGroup As New DirectoryEntry
        If results.Count <> 0 Then
            For Each srGroup In results

                Try
                    ' SearchResult.GetDirectoryEntry opens a separate entry for each group. A
                    ' listed failure skips only that group; any other exception type ends the
                    ' whole method.
                    entryGroup = srGroup.GetDirectoryEntry

                    strNombre = entryGroup.Properties("sAMAccountName").Value.ToString()

                    GetGroupList.Add(strNombre)

                Catch exc As System.FormatException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error de formato del dato al obtener la lista de los grupos del directorio activo  " & exc.Message)

                Catch exc As System.AccessViolationException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, No tienes permisos para acceder a este dato de " & exc.Message)

                Catch exc As System.ArgumentOutOfRangeException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & exc.Message)

                Catch exc As System.OperationCanceledException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & exc.Message)

                Catch exc As System.Data.OperationAbortedException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & exc.Message)

                Catch exc As System.OutOfMemoryException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, La memoria está totalmente ocupada " & exc.Message)

                Catch exc As System.FieldAccessException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error al acceder a al ubicación física del dato " & exc.Message)

                Catch exc As System.MissingFieldException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error al acceder a al ubicación física del dato, no existe " & exc.Message)

                End Try
            Next

        End If
    End Function

    ''' <summary>
    ''' Metodo para obtener el valor de una propiedad tipo string de un grupo
    ''' </summary>
    ''' <param name="GroupName">Nombre del grupo que estamos buscando</param>
    ''' <param name="GroupProperty">Propiedad que queremos obtener</param>
    ''' <returns>Devolvemos el valor de la propiedad</returns>
    ''' <remarks>Nos permite obtener el valor de una propiedad que sea de tipo String si queremos obtener un dato de un tipo diferente utilizaremos otras funciones como GetUserPropertyBool</remarks>
    Public Shared Function GetGroupProperty(ByVal GroupName As String, ByVal GroupProperty As String) As String

        ' Reads an attribute as text from the first group whose sAMAccountName matches. There are
        ' three outcomes: empty text when no group matches or the attribute has no value, the
        ' value's ToString otherwise, and Nothing when a listed exception is caught.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        GetGroupProperty = Nothing
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GroupName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        Dim SearchResults As SearchResult
        results = searcher.FindAll()


        If results.Count = 0 Then
            Return ""
        End If

        SearchResults = results(0)

        Try

            ' For an attribute holding several values, Value is an Object array, and ToString
            ' gives the array's type name rather than the values; GetGroupPropertyObject or
            ' GetGroupPropertyOIdentifier return those. Numbers come back as decimal text, for
            ' example groupType &H80000004 as -2147483644.
            If SearchResults.GetDirectoryEntry.Properties(GroupProperty).Value IsNot Nothing Then
                GetGroupProperty = SearchResults.GetDirectoryEntry.Properties(GroupProperty).Value.ToString
            Else
                GetGroupProperty = ""
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GroupProperty & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & GroupProperty & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & GroupProperty & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & GroupProperty & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & GroupProperty & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & GroupProperty & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & GroupProperty & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & GroupProperty & Exp.Message)

        End Try


    End Function

    ''' <summary>
    ''' Funcion que nos permite
    ''' </summary>
    ''' <param name="GroupName">Login en windows 2000 del grupo del que queremos obtener un dato</param>
    ''' <param name="GroupProperty">Nombre del atributo que queremos obtener </param>
    ''' <returns>Devolvemos el valor del atributo del tipo String que hemos obtenido, si hemos obtenido algún otro tipo de dato utilizaremos las funciones GetUserPropertyBool o GetUserPropertyObject</returns>
    ''' <remarks>Se utilizará para obtener los atributos de la clase usuario que poseen un único valor, que es del tipo String.
    ''' El atributo recibido ha de ser el nombre interno que se le ha dado dentro del directorio, que puede ser el que se ve en la interfaz menos los espacio, mirar los alias, o el otro.
    ''' El atributo recibido ha de de ser un string, si fuese otro tipo de dato utilizar GetUserPropertyBool o UserPropertyObject
    ''' UserPropertyObject es la función que obtiene los datos que tengan más de un valor.
    ''' </remarks>
    Public Shared Function GetGroupPropertyRefresh(ByVal GroupName As String, ByVal GroupProperty As String) As String
        ' Differs from GetGroupProperty in reading the value from a new entry built from the
        ' result's path and refreshed for only the requested attribute. It therefore returns the
        ' server's current value and can read values the directory computes on request, such as
        ' canonicalName, which a plain property load omits. The new entry has no credentials set,
        ' so it binds as the current process user.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        GetGroupPropertyRefresh = Nothing
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GroupName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        results = searcher.FindAll()
        If results.Count = 0 Then
            Return ""
        End If

        Dim dirEntry_d As DirectoryEntry
        dirEntry_d = New DirectoryEntry(results(0).Path)

        Try

            ' RefreshCache with one name fetches just that attribute, and the Properties read
            ' below then comes from this fresh cache. Outcomes match GetGroupProperty: empty text
            ' when there is no group or no value, Nothing after a caught exception.
            dirEntry_d.RefreshCache(New String() {GroupProperty})

            If dirEntry_d.Properties(GroupProperty).Value IsNot Nothing Then
                GetGroupPropertyRefresh = dirEntry_d.Properties(GroupProperty).Value.ToString
            Else
                GetGroupPropertyRefresh = ""
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder a un atributo del grupo,Error de formato del dato a obtener en  " & GroupProperty & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & GroupProperty & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & GroupProperty & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & GroupProperty & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & GroupProperty & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & GroupProperty & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & GroupProperty & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & GroupProperty & Exp.Message)

        End Try


    End Function

    ''' <summary>
    ''' Obtiene un atributo de tipo Objeto de un grupo
    ''' </summary>
    ''' <param name="Grupo">Login del grupo que queremos obtener el dato</param>
    ''' <param name="Propiedad">Nombre del atributo que queremos obtener</param>
    ''' <returns>Devolvemos un objeto que será el atributo que necesitamos</returns>
    ''' <remarks>Acepta atributos tanto multivaluados como mono valorados, para el último caso se devolvería un solo elemento, </remarks>
    Public Shared Function GetGroupPropertyObject(ByVal Grupo As String, ByVal Propiedad As String) As Object

        ' Returns the raw Value of the first matching group's attribute: Nothing if unset, a
        ' single object for one value, or an Object array for several, which is how CopyGroup
        ' tells one member from many. When no group matches, it returns the Integer 0 instead.
        Dim EntryGroup_p As New DirectoryEntry
        EntryGroup_p.Username = Settings.adminLogon
        EntryGroup_p.Password = Settings.adminPassword
        EntryGroup_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGroup As New DirectorySearcher(EntryGroup_p)
        searcherGroup.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(Grupo) & "))"
        searcherGroup.SearchScope = SearchScope.Subtree

        Dim ResultadosGrupo As SearchResultCollection

        'Prepare values to return
        GetGroupPropertyObject = Nothing

        'List with the groups in the group
        Dim Grupos As New List(Of String)()

        searcherGroup.SearchScope = SearchScope.Subtree
        ResultadosGrupo = searcherGroup.FindAll()

        Dim ResultadoGrupo As SearchResult

        If ResultadosGrupo.Count = 0 Then
            Return 0
        Else
            ResultadoGrupo = ResultadosGrupo(0)

            Try

                GetGroupPropertyObject = ResultadoGrupo.GetDirectoryEntry.Properties(Propiedad).Value

            Catch Exp As System.FormatException

                MsgBox("Error al acceder a un atributo del grupo,Error de formato del dato a obtener en  " & Propiedad & Exp.Message)

            Catch Exp As System.AccessViolationException

                MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & Propiedad & Exp.Message)

            Catch Exp As System.ArgumentOutOfRangeException

                MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & Propiedad & Exp.Message)

            Catch Exp As System.OperationCanceledException

                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & Propiedad & Exp.Message)

            Catch Exp As System.Data.OperationAbortedException

                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & Propiedad & Exp.Message)

            Catch Exp As System.OutOfMemoryException

                MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & Propiedad & Exp.Message)

            Catch Exp As System.FieldAccessException

                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & Propiedad & Exp.Message)

            Catch Exp As System.MissingFieldException

                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & Propiedad & Exp.Message)

            End Try
        End If

    End Function

    ''' <summary>
    ''' Funcion que obtiene el atributo login del grupo a partir de su atributo distinguished name
    ''' </summary>
    ''' <param name="GroupDN">Atributo distinguished name del grupo que queremos averiguar su login</param>
    ''' <returns>Devolvemos un String con el Login del grupo que estabamos buscando</returns>
    ''' <remarks>Utilizaremos el DN del grupo para obtener su LOGIN y viceversa, oseà que a partir de este LOGIN obtendremos el DN del grupo.</remarks>
    Public Shared Function GetGrouplogonN(ByVal GroupDN As String) As String
        ' Maps a group's distinguishedName to its sAMAccountName. Because the DN is escaped as a
        ' filter value, a backslash escape inside it, such as \, in a name containing a comma, is
        ' sent as \5c, and the server reads that back as the literal backslash stored in the DN.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        GetGrouplogonN = Nothing
        searcher.Filter = "(&(objectClass=group) (distinguishedName=" & EscapeFilterValue(GroupDN) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        Dim SearchResults As SearchResult

        results = searcher.FindAll()

        ' No hay Datos is returned both when no group has this DN and when it has no
        ' sAMAccountName, so callers compare against that text. Nothing comes back only after a
        ' caught exception.
        If results.Count = 0 Then
            Return "No hay Datos"
        End If
        Try

            SearchResults = results(0)
            If SearchResults.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                GetGrouplogonN = SearchResults.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString
            Else
                GetGrouplogonN = "No hay Datos"
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder al nombre de login del grupo, Error de formato del nombre de login a obtener en  " & GroupDN & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder al nombre de login del grupo, No tienes permisos para acceder al nombre de login de " & GroupDN & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder al nombre de login del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GroupDN & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder al nombre de login del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GroupDN & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder al nombre de login del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GroupDN & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder al nombre de login del grupo, La memoria está totalmente ocupada " & GroupDN & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder al nombre de login del grupo, Error al acceder a al ubicación física del dato " & GroupDN & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder al nombre de login del grupo, Error al acceder a al ubicación física del dato, no existe " & GroupDN & Exp.Message)

        End Try

    End Function

    ''' <summary>
    ''' Función que nos devuelve la lista de grupos a los que pertenece el grupo que estamos buscando.
    ''' </summary>
    ''' <param name="GName">Login en Windows 2000 del grupo del que queremos obtener la lista de grupos en los que es miembro</param>
    ''' <returns>Nos devolverà un List(Of string) con los grupos en los que es miembro.</returns>
    ''' <remarks>Su uso, en principio, será para obtener los grupos de los que es miembro un usuario para luego poder asignar los grupos en
    ''' otros usuarios a partir de los que ya tiene el original.</remarks>
    Public Shared Function GetGroupGroups(ByVal GName As String) As List(Of String)
        ' Runs two searches. The first finds the group by sAMAccountName to get its DN; the second
        ' finds every group whose member attribute contains that DN. Only direct parents are
        ' returned: if G is in P and P is in Q, the result for G holds P but not Q.
        Dim EntryGroup_p As New DirectoryEntry
        EntryGroup_p.Username = Settings.adminLogon
        EntryGroup_p.Password = Settings.adminPassword
        EntryGroup_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGroup_p As New DirectorySearcher(EntryGroup_p)
        searcherGroup_p.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcherGroup_p.SearchScope = SearchScope.Subtree

        Dim ResultadosGrupo_p As SearchResultCollection


        'Prepare values to return
        GetGroupGroups = Nothing

        ResultadosGrupo_p = searcherGroup_p.FindAll()


        ' The first search must find the group, since its first result is read without a count
        ' check; a missing name raises an exception that is not among those handled below. This
        ' entry is built from the path without credentials.
        Dim Entry_p As New DirectoryEntry(ResultadosGrupo_p(0).Path)
        Dim DN As String = Entry_p.Properties("distinguishedName").Value.ToString

        'La Bùsqueda de los grupos que contiene al grupo

        Dim EntryUser As New DirectoryEntry
        EntryUser.Username = Settings.adminLogon
        EntryUser.Password = Settings.adminPassword
        EntryUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGrupos As New DirectorySearcher(EntryUser)
        searcherGrupos.Filter = "(&(objectClass=group) (member=" & EscapeFilterValue(DN) & "))"
        searcherGrupos.SearchScope = SearchScope.Subtree

        Dim resultados As SearchResultCollection
        resultados = searcherGrupos.FindAll()

        GetGroupGroups = New List(Of String)
        Dim resultado As SearchResult
        Dim i As Int32 = 1

        'rellenamos la lista de grupos a los que pocece el grupo
        For Each resultado In resultados
            Try
                ' Each parent is bound again from its path, without credentials, only to read its
                ' sAMAccountName. A listed failure skips that parent and the loop continues.
                Dim Grupo As New DirectoryEntry(resultado.Path)
                GetGroupGroups.Add(Grupo.Properties("sAMAccountName").Value.ToString)
            Catch Exp As System.FormatException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error de formato del nombre de login a obtener en  " & GName & Exp.Message)

            Catch Exp As System.AccessViolationException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, No tienes permisos para acceder al nombre de login de " & GName & Exp.Message)

            Catch Exp As System.ArgumentOutOfRangeException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GName & Exp.Message)

            Catch Exp As System.OperationCanceledException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GName & Exp.Message)

            Catch Exp As System.Data.OperationAbortedException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GName & Exp.Message)

            Catch Exp As System.OutOfMemoryException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, La memoria está totalmente ocupada " & GName & Exp.Message)

            Catch Exp As System.FieldAccessException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error al acceder a al ubicación física del dato " & GName & Exp.Message)

            Catch Exp As System.MissingFieldException

                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error al acceder a al ubicación física del dato, no existe " & GName & Exp.Message)

            End Try
        Next

        Return GetGroupGroups

    End Function

    ''' <summary>
    ''' Funcion que nos devuelve la lista de miembros de un grupo.
    ''' </summary>
    ''' <param name="GName">Login en Windows 2000 del grupo del que queremos obtener la lista de miembros</param>
    ''' <returns>Nos devolverà un List(Of string) con los miembros del Grupo .</returns>
    ''' <remarks>Su uso, en principio, será para obtener los miembros de un Grupo para poder mirar su login.</remarks>
    Public Shared Function GetGroupMembers(ByVal GName As String) As List(Of String)

        ' Finds the group's DN, then searches for objects of any class whose memberOf contains it,
        ' and collects each one's sAMAccountName. The returned list is never Nothing. It is empty
        ' when the group is missing, after the no encuentro grupo message, or when the group has
        ' no members.
        Dim EntryGroup_p As New DirectoryEntry
        EntryGroup_p.Username = Settings.adminLogon
        EntryGroup_p.Password = Settings.adminPassword
        EntryGroup_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGroup As New DirectorySearcher(EntryGroup_p)
        searcherGroup.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcherGroup.SearchScope = SearchScope.Subtree

        Dim ResultadosGrupo As SearchResultCollection

        'preparamos los valores a devolver
        GetGroupMembers = Nothing
        'Lista con los miembros del grupo
        Dim Usuarios As New List(Of String)()
        ResultadosGrupo = searcherGroup.FindAll()

        Dim ResultadoGrupo As SearchResult

        If ResultadosGrupo.Count > 0 Then

            Dim GrupoActual As DirectoryEntry
            Dim DN As String

            'Obtención de datos del grupo
            GrupoActual = New DirectoryEntry(ResultadosGrupo(0).Path)

            DN = GrupoActual.Properties("distinguishedName").Value.ToString

            'La Bùsqueda de los miembros del grupo

            Dim EntryUser As New DirectoryEntry
            EntryUser.Username = Settings.adminLogon
            EntryUser.Password = Settings.adminPassword
            EntryUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim searcherUsuarios As New DirectorySearcher(EntryUser)
            ' memberOf is the directory-maintained reverse of member, so this returns the group's
            ' direct members found under the search root; members reached through a nested group
            ' are not expanded.
            searcherUsuarios.Filter = "(&(memberOf=" & EscapeFilterValue(DN) & "))"
            searcherUsuarios.SearchScope = SearchScope.Subtree

            Dim resultadosUsr As SearchResultCollection
            resultadosUsr = searcherUsuarios.FindAll()

            If resultadosUsr.Count > 0 Then
                Dim resultadoUsr As SearchResult
                Dim i As Int32 = 1

                'rellenamos la lista de miembros del grupo
                For Each resultadoUsr In resultadosUsr
                    Try
                        ' Credentials are set on each member entry before its sAMAccountName is
                        ' read. A listed failure skips only that member.
                        Dim Usuario As New DirectoryEntry(resultadoUsr.Path)
                        Usuario.Username = Settings.adminLogon
                        Usuario.Password = Settings.adminPassword
                        Usuario.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                        Usuarios.Add(Usuario.Properties("sAMAccountName").Value.ToString)
                    Catch Exp As System.FormatException

                        MsgBox("Error al acceder a los miembros del grupo, Error de formato del nombre de login al obtener los miembros del grupo  " & GName & Exp.Message)

                    Catch Exp As System.AccessViolationException

                        MsgBox("Error al acceder a los miembros del grupo, No tienes permisos para acceder a los miembros de " & GName & Exp.Message)

                    Catch Exp As System.ArgumentOutOfRangeException

                        MsgBox("Error al acceder a los miembros del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GName & Exp.Message)

                    Catch Exp As System.OperationCanceledException

                        MsgBox("Error al acceder a los miembros del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GName & Exp.Message)

                    Catch Exp As System.Data.OperationAbortedException

                        MsgBox("Error al acceder a los miembros del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GName & Exp.Message)

                    Catch Exp As System.OutOfMemoryException

                        MsgBox("Error al acceder a los miembros del grupo, La memoria está totalmente ocupada " & GName & Exp.Message)

                    Catch Exp As System.FieldAccessException

                        MsgBox("Error al acceder a los miembros del grupo, Error al acceder a al ubicación física del dato " & GName & Exp.Message)

                    Catch Exp As System.MissingFieldException

                        MsgBox("Error al acceder a los miembros del grupo, Error al acceder a al ubicación física del dato, no existe " & GName & Exp.Message)

                    End Try
                Next

            End If

        Else
            MsgBox("no encuentro grupo")
        End If

        Return Usuarios
    End Function


    ''' <summary>
    ''' Metodo para obtener el valor de una propiedad booleana del grupo 
    ''' </summary>
    ''' <param name="GName">Login en Windows 2000 del grupo que queremos obtener la propiedad</param>
    ''' <param name="GProperty">Nombre del atributo que queremos obtener</param>
    ''' <returns>Devolvemos el valor del atributo como Boolean</returns>
    Public Shared Function GetGroupPropertyBool(ByVal GName As String, ByVal GProperty As String) As Boolean

        ' Converts the first matching group's attribute with CBool. A missing value, Nothing,
        ' gives False, and stored TRUE or FALSE text converts to the matching Boolean. When no
        ' group matches, Vacio is shown and the function ends without a Return, so it returns
        ' False. A missing attribute and a caught exception give the same False.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim SearchResults As SearchResult

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Vacio")
        Else

            SearchResults = results(0)
            Try

                GetGroupPropertyBool = CBool(SearchResults.GetDirectoryEntry.Properties(GProperty).Value)

            Catch Exp As System.FormatException

                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & Exp.Message)

            Catch Exp As System.AccessViolationException

                MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & Exp.Message)

            Catch Exp As System.ArgumentOutOfRangeException

                MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & Exp.Message)

            Catch Exp As System.OperationCanceledException

                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & Exp.Message)

            Catch Exp As System.Data.OperationAbortedException

                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & Exp.Message)

            Catch Exp As System.OutOfMemoryException

                MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & Exp.Message)

            Catch Exp As System.FieldAccessException

                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & Exp.Message)

            Catch Exp As System.MissingFieldException

                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & Exp.Message)

            End Try
        End If

    End Function

    ''' <summary>
    ''' Funcion que obtiene el atributo del tipo entero del grupo
    ''' </summary>
    ''' <param name="GName">Login en windows 2000 del Grupo que queremos obtener el dato</param>
    ''' <param name="GProperty">Nombre del atributo que queremos obtener</param>
    ''' <returns>Devolvemos el valor de la propiedad que estamos buscando como un número entero</returns>
    Public Shared Function GetGroupPropertyInteger(ByVal GName As String, ByVal GProperty As String) As Integer
        ' Returns -1 when no group matches. It returns CInt(Nothing), that is 0, when the
        ' attribute is unset, and 0 also after a caught exception, so 0 does not distinguish an
        ' unset value from a failure. CInt raises OverflowException for values outside the Int32
        ' range, and that type is not among those handled.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error obteniendo dato")
            Return -1
        End If

        Dim resultados As New DirectoryEntry(results(0).Path)

        Try
            GetGroupPropertyInteger = CInt(resultados.Properties(GProperty).Value)

        Catch Exp As System.FormatException

            MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & Exp.Message)

        End Try

    End Function

    ''' <summary>
    ''' Funcion que nos devuelve el atributo multivaluado y de tipo objeto del grupo  pero con el mayor interval
    ''' </summary>
    ''' <param name="GName">Login en windows 2000 del grupo que queremos obtener el dato</param>
    ''' <param name="GProperty">Nombre del atributo que queremos obtener</param>
    ''' <returns>Devolvemos el valor de la propiedad</returns>
    Public Shared Function GetGroupPropertyOIdentifier(ByVal GName As String, ByVal GProperty As String) As String
        ' Returns the text of the last value in the attribute's collection. With values a, b, c
        ' the Count is 3 and index 2 gives c; with one value, index 0 gives it. The result is
        ' empty text when the group is missing or the attribute unset, and Nothing after a caught
        ' exception.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        results = searcher.FindAll()

        If results.Count = 0 Then
            Return ""
        End If

        Dim resultados As New DirectoryEntry(results(0).Path)

        Try
            If resultados.Properties(GProperty).Value IsNot Nothing Then
                ' The collection is indexed directly, so one value or several both work.
                Dim dato As PropertyValueCollection = resultados.Properties(GProperty)
                GetGroupPropertyOIdentifier = dato(dato.Count - 1).ToString
            Else
                GetGroupPropertyOIdentifier = ""
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & Exp.Message)

        End Try

    End Function

    ''' <summary>
    ''' Devuelve la fecha de password de los usuarios de Windows Server 2003 y de Windows 2000
    ''' </summary>
    ''' <param name="GName">Login en Windows 2000 del grupo que queremos obtener la propiedad</param>
    ''' <param name="GProperty">Nombre de la propiedad que queremos obtener</param>
    ''' <returns>Devolvemos la fecha del password como un string</returns>
    Public Shared Function GetGroupPropertyLargeInterval(ByVal GName As String, ByVal GProperty As String) As String
        ' Reads a 64-bit attribute, which ADSI delivers as a COM object with two 32-bit halves,
        ' and returns it as decimal text. The result is empty text when the group is missing or
        ' the attribute unset.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        results = searcher.FindAll()

        If results.Count = 0 Then
            Return ""
        End If

        Dim resultados As New DirectoryEntry(results(0).Path)

        If resultados.Properties(GProperty).Value Is Nothing Then
            Return ""
        End If

        Dim highPart As Int32
        Dim lowPart As Int32
        Dim int64Value As Int64
        ' The type is reached through the ActiveDs namespace, separate from the IADsLargeInteger
        ' interface declared inside this class; both expose the same HighPart and LowPart pair.
        Dim largeInteger As ActiveDs.IADsLargeInteger

        ' Get the bytes from the high and low parts of the IADsLargeInteger
        Dim largeIntBytes(7) As Byte

        ' The cast and the byte assembly sit outside the Try, so a value that is not a large
        ' integer raises InvalidCastException straight to the caller.
        largeInteger = CType(resultados.Properties(GProperty).Value, ActiveDs.IADsLargeInteger)
        lowPart = largeInteger.LowPart
        highPart = largeInteger.HighPart
        ' LowPart is a signed Int32, so HighPart * 2^32 + LowPart would come out wrong whenever
        ' bit 31 of the low half is set; copying the raw bytes treats the low half as unsigned.
        ' Example: HighPart 1 and LowPart -1 give bytes FF FF FF FF 01 00 00 00, which read back
        ' as 8589934591, that is 2^33 - 1. BitConverter uses the machine's byte order, so the
        ' halves land in these places on little-endian machines.
        BitConverter.GetBytes(lowPart).CopyTo(largeIntBytes, 0)
        BitConverter.GetBytes(highPart).CopyTo(largeIntBytes, 4)

        ' Get the LargeInt value as Int64
        int64Value = BitConverter.ToInt64(largeIntBytes, 0)
        Try

            If resultados.Properties(GProperty).Value IsNot Nothing Then
                GetGroupPropertyLargeInterval = int64Value.ToString
            Else
                GetGroupPropertyLargeInterval = ""
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & Exp.Message)

        End Try

    End Function

    ''' <summary>
    ''' Funcion que obtiene el atributo login del directorio activo a partir de su atributo CN, para las clases que acepten este atributo como identificador
    ''' </summary>
    ''' <param name="GroupCN">Atributo CN La clase de la que queremos obtener el atributo login en windows 2000</param>
    ''' <returns>Nos devolverà un string con el login</returns>
    Public Shared Function GetGrouplogonNCN(ByVal GroupCN As String) As String
        ' Same as GetGrouplogonN but matched on cn. When several groups share a cn, the first
        ' result's sAMAccountName is returned; the missing case returns No hay Datos.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (cn=" & EscapeFilterValue(GroupCN) & "))"
        searcher.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim SearchResults As SearchResult

        results = searcher.FindAll()

        If results.Count = 0 Then
            Return "No hay Datos"
        End If

        SearchResults = results(0)
        Try

            If SearchResults.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                GetGrouplogonNCN = SearchResults.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString
            Else
                GetGrouplogonNCN = "No hay Datos"
            End If

        Catch Exp As System.FormatException

            MsgBox("Error al acceder al nombre canónico del grupo, Error de formato del nombre de login a obtener  " & Exp.Message)

        Catch Exp As System.AccessViolationException

            MsgBox("Error al acceder al nombre canónico del grupo, No tienes permisos para acceder al nombre de login " & Exp.Message)

        Catch Exp As System.ArgumentOutOfRangeException

            MsgBox("Error al acceder al nombre canónico del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & Exp.Message)

        Catch Exp As System.OperationCanceledException

            MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & Exp.Message)

        Catch Exp As System.Data.OperationAbortedException

            MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & Exp.Message)

        Catch Exp As System.OutOfMemoryException

            MsgBox("Error al acceder al nombre canónico del grupo, La memoria está totalmente ocupada " & Exp.Message)

        Catch Exp As System.FieldAccessException

            MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato " & Exp.Message)

        Catch Exp As System.MissingFieldException

            MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato, no existe " & Exp.Message)

        End Try

    End Function

    ''' <summary>
    ''' La carga los grupos administrativos desde AD
    ''' </summary>
    ''' <returns>devuelve una lista de cadenas con los grupos administrativos del directorio activo</returns>
    Public Shared Function CargarAdminGroup() As List(Of String)
        ' Reads configurationNamingContext from RootDSE to reach the configuration partition. It
        ' then searches that partition for msExchOrganizationContainer objects and, under each
        ' one, for msExchAdminGroup objects. Each pair becomes an entry made of the container's
        ' cn, a slash and the admin group's cn, such as Org/Grupo. The list is empty when the
        ' partition holds no such objects.
        Dim ldap As String
        Dim rootEntry As New DirectoryEntry("LDAP://RootDSE")
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ldap = "LDAP://" + rootEntry.Properties("configurationNamingContext").Value
        Dim oMngEntry As New DirectoryEntry(ldap)
        oMngEntry.Username = Settings.adminLogon
        oMngEntry.Password = Settings.adminPassword
        oMngEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim oSearcher As New DirectorySearcher(oMngEntry)
        oSearcher.Filter = "(&(objectCategory=msExchOrganizationContainer))"
        oSearcher.SearchScope = SearchScope.Subtree
        Dim oResults As SearchResultCollection
        Dim oResult As SearchResult

        Dim oResults1 As SearchResultCollection
        Dim oResult1 As SearchResult

        Dim adminGroups As New List(Of String)

        oResults = oSearcher.FindAll


        For Each oResult In oResults

            Dim oMngEntry1 As New DirectoryEntry(oResult.Path)
            oMngEntry1.Username = Settings.adminLogon
            oMngEntry1.Password = Settings.adminPassword
            ' The inner searcher is rooted at each container found, so every admin group is paired
            ' only with the container that holds it. With two containers holding one admin group
            ' each, the list has two entries.
            Dim oSearcher1 As DirectorySearcher = New DirectorySearcher(oMngEntry1)
            oSearcher1.Filter = "(&(objectCategory=msExchAdminGroup))"
            oSearcher1.SearchScope = SearchScope.Subtree

            oResults1 = oSearcher1.FindAll
            For Each oResult1 In oResults1
                Try
                    ' Both cn values are read through fresh entries for every inner result, so the
                    ' container's cn is reread once per admin group. A listed failure skips only
                    ' that pair.
                    adminGroups.Add(oResult.GetDirectoryEntry.Properties("cn").Value.ToString + "/" + oResult1.GetDirectoryEntry.Properties("cn").Value.ToString)

                Catch Exp As System.FormatException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error de formato al obtener los grupos administrativos del directorio activo  " & Exp.Message)

                Catch Exp As System.AccessViolationException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, No tienes permisos para acceder a los grupos administrativos del directorio activo " & Exp.Message)

                Catch Exp As System.ArgumentOutOfRangeException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & Exp.Message)

                Catch Exp As System.OperationCanceledException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & Exp.Message)

                Catch Exp As System.Data.OperationAbortedException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & Exp.Message)

                Catch Exp As System.OutOfMemoryException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, La memoria está totalmente ocupada " & Exp.Message)

                Catch Exp As System.FieldAccessException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error al acceder a al ubicación física del dato " & Exp.Message)

                Catch Exp As System.MissingFieldException

                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error al acceder a al ubicación física del dato, no existe " & Exp.Message)

                End Try

            Next
        Next
        Return adminGroups
    End Function

    ''' <summary>
    ''' Imprimir la información del grupo Grupo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo que queremos actualizar</param>
    ''' <param name="Datos">Información que queremos asignar</param>
    ''' <remarks>No utilizable para el asignar un atributo que sea multivaluado, para utilizar con este tipo de atributos utilizaremos 
    ''' UserSetPropertyInsert o UserSetPropertyRemove.</remarks>
    Public Shared Sub SetGroupProperty(ByVal GName As String, ByVal GProperty As String, ByVal Datos As String)

        ' Assigning Value replaces every current value of the attribute with Datos, which suits
        ' single-valued attributes; on member it leaves exactly one member. When no group matches,
        ' a message is shown and nothing changes.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error cargando" & GProperty)
        Else
            Dim entry As New DirectoryEntry(results(0).Path)

            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The change stays in the entry's cache until CommitChanges. Only the three listed
            ' exception types are reported here; others propagate, which is how CopyGroup's Try
            ' blocks see them.
            entry.Properties(GProperty).Value = Datos
            Try
                entry.CommitChanges()
            Catch Ex As System.NullReferenceException

                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & GProperty & Ex.Message)

            Catch Exp As System.FormatException

                MsgBox("Error de formato del dato a introducir en  " & GProperty & Exp.Message)

            Catch Exp As System.UnauthorizedAccessException

                MsgBox("No tienes permisos para asignar este dato a " & GProperty & Exp.Message)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Inserta información en un atributo del grupo
    ''' </summary>
    ''' <param name="GName">Login en windows 2000 del usuario que queremos grabar información</param>
    ''' <param name="GProperty">Nombre del atributo donde queremos grabar la información</param>
    ''' <param name="datos">Información que queremos grabar</param>
    ''' <param name="indice">Posición prevista en la lista de atributos; el valor se añade al final de la lista.</param>
    Public Shared Sub SetGroupPropertyInsert(ByVal GName As String, ByVal GProperty As String, ByVal datos As String, ByVal indice As String)
        ' Appends datos as one more value of a multi-valued attribute on the first group matched
        ' by sAMAccountName, in a single write. When no group matches, Error obteniendo dato is
        ' shown and nothing is written.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim results As SearchResultCollection
        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error obteniendo dato")
        Else

            Dim Entry_p As New DirectoryEntry(results(0).Path)

            Entry_p.Username = Settings.adminLogon
            Entry_p.Password = Settings.adminPassword
            Entry_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' RefreshCache loads just this attribute's current values, so Add appends to what the
            ' server holds and CommitChanges sends the list with the new value at its end.
            Entry_p.RefreshCache(New String() {GProperty})
            Entry_p.Properties(GProperty).Add(datos)

            Try
                Entry_p.CommitChanges()
            Catch exp As System.UnauthorizedAccessException
                MsgBox("No tienes permisos para insertar objetos en " & GProperty & exp.Message)

            Catch exp As System.ArgumentException
                MsgBox("El argumento no tiene el formato adecuado para insertarlo en " & GProperty & exp.Message)

            Catch exp As System.Data.DuplicateNameException
                MsgBox("El objeto a insertar ya existe en " & GProperty & exp.Message)

            Catch exp As System.FormatException
                MsgBox("El objeto a insertar posee un formato no valido para " & GProperty & exp.Message)

            Catch exp As System.IndexOutOfRangeException
                MsgBox("El objeto a insertar no entra en el rango de " & GProperty & exp.Message)
            End Try

            ' Close releases the entry after the write, both on success and after one of the
            ' listed errors; an unlisted exception leaves the method before this line.
            Entry_p.Close()
        End If

    End Sub

    ''' <summary>
    ''' Remover todos los elementos del grupo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo que queremos desvincular</param>
    ''' <param name="GProperty">Nombre de la Propiedad que queremos eliminar : Posibles valores: mail, logOnhours</param>
    ''' <remarks>
    ''' Propiedades a eliminar de un Grupo de gran envergadura
    ''' </remarks>
    Public Shared Sub SetGroupPropertyRemove(ByVal GName As String, ByVal GProperty As String)
        ' Clears every value of the attribute on the first matching group and commits the change,
        ' which leaves the attribute with no values.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error obteniendo dato")
        Else

            Dim resultados As New DirectoryEntry(results(0).Path)

            resultados.Username = Settings.adminLogon
            resultados.Password = Settings.adminPassword
            resultados.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Clear marks the whole attribute for removal in the cache; the server changes only at
            ' CommitChanges.
            resultados.Properties(GProperty).Clear()

            Try
                resultados.CommitChanges()
            Catch Exp As System.UnauthorizedAccessException

                MsgBox("No tiene permisos para eliminar los elementos de " & GProperty & Exp.Message)

            Catch Exp As System.ArgumentNullException

                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & Exp.Message)

            End Try

            resultados.Close()
        End If

    End Sub

    ''' <summary>
    ''' Eliminar todos los elementos de un atributo multivaluado
    ''' </summary>
    ''' <param name="GName">login en windows 2000 del grupo que queremos modificar</param>
    ''' <param name="GProperty">Nombre del atributo al que queremos eliminar los valores</param>
    ''' <remarks>Este tipo de atributos, los multivaluados se eliminaràn utilizando esta función si se quiere desaparecer de la lista, o con
    ''' SetGroupPropertyRemove si sólo es un elemento de la lista.</remarks>
    Public Shared Sub ClearGroupProperty(ByVal GName As String, ByVal GProperty As String)
        ' Does the same work as SetGroupPropertyRemove: every value of GProperty is cleared and
        ' the change is committed. Here Clear is called before the credentials are set on the
        ' entry.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection

        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error obteniendo datos")
        Else

            Dim resultados As New DirectoryEntry(results(0).Path)

            resultados.Properties(GProperty).Clear()
            resultados.Username = Settings.adminLogon
            resultados.Password = Settings.adminPassword
            resultados.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Try
                resultados.CommitChanges()
            Catch Exp As System.UnauthorizedAccessException

                MsgBox("No tiene permisos para eliminar los elementos de " & GProperty & Exp.Message)

            Catch Exp As System.ArgumentNullException

                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & Exp.Message)
            End Try

            resultados.Close()
        End If

    End Sub

    ''' <summary>
    ''' Asignar una valor booleano a un atributo del grupo
    ''' </summary>
    ''' <param name="GName">Nombre de login en windows 2000 del grupo que queremos modificar</param>
    ''' <param name="GProperty">Nombre del atributo del grupo</param>
    ''' <param name="Datos">Booleano que queremos asignar</param>
    Public Shared Sub SetGroupPropertyBool(ByVal GName As String, ByVal GProperty As String, ByVal Datos As Boolean)

        ' Writes Datos as the single value of the attribute. When no group matches, Error cargando
        ' followed by the attribute name is shown and the method exits without writing.
        Dim entry_d As New DirectoryEntry
        entry_d.Username = Settings.adminLogon
        entry_d.Password = Settings.adminPassword
        entry_d.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher As New DirectorySearcher(entry_d)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeFilterValue(GName) & "))"
        searcher.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        results = searcher.FindAll()

        If results.Count = 0 Then
            MsgBox("Error cargando" & GProperty)
            Exit Sub
        End If
        Dim resultados As New DirectoryEntry(results(0).Path)
        resultados.Username = Settings.adminLogon
        resultados.Password = Settings.adminPassword
        resultados.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        resultados.Properties(GProperty).Value = Datos
        Try
            resultados.CommitChanges()
        Catch Exp As System.UnauthorizedAccessException

            MsgBox("Error, No tienes permisos para asignar un booleano a " & GProperty & Exp.Message)

        Catch Exp As System.ArgumentException

            MsgBox("Error, El argumento no es un booleano no se puede asignar a " & GProperty & Exp.Message)

        Catch Exp As System.FormatException

            MsgBox("Error, El argumento no es un booleano no se puede asignar a " & GProperty & Exp.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Función que nos sirve para añadir un usuario al grupo.
    ''' </summary>
    ''' <param name="UserName">Login del usuario que queremos añadir al grupo</param>
    ''' <param name="GroupName">Login del grupo al que queremos añadir al usuario</param>
    Public Shared Sub AddUserToGroup2(ByVal UserName As String, ByVal GroupName As String)
        Dim oraiz As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)

        Dim search As New DirectorySearcher
        search.SearchRoot = oraiz
        search.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeFilterValue(UserName) & "))"

        Dim entryUsr As DirectoryEntry
        Dim resultUsr As SearchResultCollection = search.FindAll
        entryUsr = New DirectoryEntry(resultUsr(0).Path)

        'Añadimos al usuario como miembro del grupo
        search.Filter = "(&(objectClass=group) (cn=" & EscapeFilterValue(GroupName) & "))"
        ' The same searcher is reused with a new filter, now matching the group by cn.
        Dim resultGrp As SearchResultCollection = search.FindAll
        Dim entryGrp As DirectoryEntry

        Dim existe As Boolean = False
        If resultGrp.Count > 0 Then
            entryGrp = New DirectoryEntry(resultGrp(0).Path)

            entryGrp.Username = Settings.adminLogon
            entryGrp.Password = Settings.adminPassword
            entryGrp.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim Objeto_GroupMember As Object
            Dim Objeto_Member As Object

            ' Invoke with Members calls the ADSI group's Members method; its result is enumerated
            ' with late binding, and each item is wrapped in a DirectoryEntry so its Name can be
            ' read.
            Objeto_GroupMember = entryGrp.Invoke("Members", Nothing)

            Dim entrElement As DirectoryEntry
            Dim NombreElemento As String

            For Each Objeto_Member In Objeto_GroupMember
                entrElement = New DirectoryEntry(Objeto_Member)
                entrElement.Username = Settings.adminLogon
                entrElement.Password = Settings.adminPassword
                entrElement.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' Name is the relative name, such as CN=Ana, not the full DN, so any member whose
                ' relative name equals the user's counts as the user. The loop stops at the first
                ' match.
                NombreElemento = entrElement.Name
                If NombreElemento <> entryUsr.Name Then
                    existe = False
                Else
                    existe = True
                    Exit For
                End If

            Next

            If existe = False Then
                ' Invoke with Add passes the user's ADsPath to the ADSI group's Add method. It
                ' runs only when no member matched, so an existing member is not added twice.
                entryGrp.Invoke("Add", New Object() {entryUsr.Path})
            End If

            Try
                ' CommitChanges runs even when the user was already a member; in that case no
                ' change is pending in the cache.
                entryGrp.CommitChanges()
            Catch exp As System.UnauthorizedAccessException
                MsgBox("No se tienen permisos para añadir al usuario al grupo " & GroupName & exp.Message)

            Catch exp As System.ArgumentNullException
                MsgBox("Ni grupo ni usuario puede ser nulo al añadir al usuario al grupo " & GroupName & exp.Message)

            End Try

            entryGrp.Close()

        Else
            ' A missing group is written to the console rather than shown in a message box.
            Console.WriteLine("No existe ese grupo")
        End If
    End Sub

    ''' <summary>
    ''' Función que nos sirve para añadir un grupo a otro
    ''' </summary>
    ''' <param name="Name">Login del grupo o usuario que queremos añadir al grupo</param>
    ''' <param name="GroupName">Login del grupo al que queremos añadir al grupo o usuario</param>
    Public Shared Sub AddToGroup(ByVal Name As String, ByVal GroupName As String)

        'Añadimos grupo o usuario al grupo
        Dim entryGrp As New DirectoryEntry
        ' The search entry has credentials but no Path, like most searches here, while the entries
        ' built later from result paths carry no credentials.
        entryGrp.Username = Settings.adminLogon
        entryGrp.Password = Settings.adminPassword
        entryGrp.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim search As New DirectorySearcher
        search.SearchRoot = entryGrp

        ' For the exact name Domain Users the method returns without any change or message.
        If GroupName <> "Domain Users" Then
            search.Filter = "(sAMAccountName=" & EscapeFilterValue(Name) & ")"
            Dim resultUsr As SearchResultCollection = search.FindAll
            ' The object must exist, because the first result is read without a count check. Any
            ' class matches, so a user, a group or another object with that sAMAccountName can be
            ' added.
            Dim entryUsr As New DirectoryEntry(resultUsr(0).Path)
            search.Filter = "(&(objectClass=group) (cn=" & EscapeFilterValue(GroupName) & "))"

            Dim resultsGrp As SearchResultCollection = search.FindAll()
            Dim existe As Boolean = False

            If resultsGrp.Count > 0 Then
                Dim entrGrp As New DirectoryEntry(resultsGrp(0).Path)

                ' member is read without a refresh. It is Nothing when the group is empty, a
                ' String for one member and an array for several. Nothing is not a String, so an
                ' empty group takes this first branch, where Contains is False and the DN goes in
                ' at index 0.
                If Not TypeOf (entrGrp.Properties("member").Value) Is String Then
                    If Not entrGrp.Properties("member").Contains(entryUsr.Properties("distinguishedName").Value.ToString) Then

                        entrGrp.RefreshCache(New String() {"member"})
                        ' Inserting at Count puts the DN after the last current value, for example
                        ' at index 3 when the group has 3 members. The commit here is outside any
                        ' Try, so its failures propagate to the caller.
                        entrGrp.Properties("member").Insert(entrGrp.Properties("member").Count, entryUsr.Properties("distinguishedName").Value.ToString)
                        entrGrp.CommitChanges()
                    End If
                Else

                    ' Value is typed Object, so Contains is late-bound to String.Contains, a
                    ' substring test on the single stored DN.
                    If Not entrGrp.Properties("member").Value.Contains(entryUsr.Properties("distinguishedName").Value.ToString) Then

                        entrGrp.RefreshCache(New String() {"member"})
                        ' With exactly one member the collection has one value, so index 1 is its
                        ' end and the new DN becomes the second value.
                        entrGrp.Properties("member").Insert(1, entryUsr.Properties("distinguishedName").Value.ToString)
                        Try
                            entrGrp.CommitChanges()
                        Catch exp As System.UnauthorizedAccessException
                            MsgBox("No se tienen permisos para añadir un miembro al grupo " & GroupName & exp.Message)
                        Catch exp As System.ArgumentNullException
                            MsgBox("Ni grupo ni el nuevo miembro puede ser nulo al añadir al usuario al grupo " & GroupName & exp.Message)
                        End Try
                    End If

                End If
            Else
                Console.WriteLine("No existe ese grupo")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Eliminar un miembro de un grupo al que es miembro
    ''' </summary>
    ''' <param name="User">Login del usuario que queremos eliminar</param>
    ''' <param name="Group">Login del grupo de la que lo queremos eliminar</param>
    ''' <remarks>Aquí borramos el usuaro como miembro de usuario, no como miembro de grupo</remarks>
    Public Shared Sub RemoveUserMemberOfGroup(ByVal User As String, ByVal Group As String)
        'Primero obtenemos el DistinguishedName del usuario que queremos eliminar

        Dim entryGroupLogon_p As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)
        ' When the user does not exist, a message is shown and nothing changes. The removal
        ' applies to every group that has the given cn.
        entryGroupLogon_p.Username = Settings.adminLogon
        ' The user search and the group search are both built on this root entry, which carries
        ' the admin credentials.
        entryGroupLogon_p.Password = Settings.adminPassword
        entryGroupLogon_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGroupLogOn_p As New DirectorySearcher(entryGroupLogon_p)

        Dim searcherUser_p As New DirectorySearcher(entryGroupLogon_p)
        searcherUser_p.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeFilterValue(User) & "))"
        searcherUser_p.SearchScope = SearchScope.Subtree

        Dim resultadosUser_p As SearchResultCollection = searcherUser_p.FindAll()
        If resultadosUser_p.Count = 0 Then
            MsgBox("Usuario no existe")
            Return
        End If

        Dim entryUser_p As New DirectoryEntry(resultadosUser_p(0).Path)

        ' DNUser is the exact text that each member value is compared with below; whole strings
        ' are compared.
        Dim DNUser As String = entryUser_p.Properties("distinguishedName").Value.ToString

        'Ahora obtenemos el grupo del que vamos a eliminar el usuario

        searcherGroupLogOn_p.Filter = "(&(objectClass=group) (cn=" & EscapeFilterValue(Group) & "))"
        searcherGroupLogOn_p.SearchScope = SearchScope.Subtree
        Dim resultadosGrupoLogon = searcherGroupLogOn_p.FindAll

        If resultadosGrupoLogon.Count > 0 Then
            Dim resultado3 As SearchResult
            Dim entryGroupLogOn As DirectoryEntry

            For Each resultado3 In resultadosGrupoLogon


                entryGroupLogOn = New DirectoryEntry(resultado3.Path)

                entryGroupLogOn.Username = Settings.adminLogon
                entryGroupLogOn.Password = Settings.adminPassword
                entryGroupLogOn.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' RefreshCache reloads member from the server before the rebuild, so the values
                ' written back below are the current ones. A group with no members is skipped and
                ' gets no commit.
                entryGroupLogOn.RefreshCache(New String() {"member"})
                If entryGroupLogOn.Properties("member").Value Is Nothing Then Continue For

                If Not TypeOf (entryGroupLogOn.Properties("member").Value) Is String Then

                    Dim resultado As Object() = CType(entryGroupLogOn.Properties("member").Value, Object())
                    Dim resultado2(resultado.Length - 1) As String
                    If (Not resultado Is Nothing) Then
                        ' Removal works by rebuilding: the current values are kept in resultado,
                        ' the attribute is cleared, and every value except DNUser is added back,
                        ' so the commit writes the full new list. Example: members A, B, C with
                        ' DNUser = B leave A and C.
                        entryGroupLogOn.Properties("member").Clear()
                        Dim i As Int32 = 0
                        For i = 0 To (resultado.Length - 1)

                            If resultado(i).ToString <> DNUser Then
                                entryGroupLogOn.Properties("member").Add(resultado(i))
                            End If

                        Next
                    End If

                ElseIf entryGroupLogOn.Properties("member").Value.ToString() = DNUser Then
                    ' With a single member the value is a String. It is cleared only when it
                    ' equals DNUser; otherwise the commit below has no change to send.
                    entryGroupLogOn.Properties("member").Clear()
                End If


                Try
                    ' Each matching group is committed in its own Try, so a failure on one group
                    ' is reported and the loop moves on to the next.
                    entryGroupLogOn.CommitChanges()
                Catch exp As System.UnauthorizedAccessException
                    MsgBox("No se tienen permisos para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                Catch exp As System.ArgumentException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                Catch exp As System.FormatException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                End Try
            Next
        Else : MsgBox("No encontrado grupo")
        End If
    End Sub

    ''' <summary>
    ''' Eliminar un miembro a partir del objeto
    ''' </summary>
    ''' <param name="User">Login a partir de un objeto de tipo usuario, equipo o grupo que queremos eliminar</param>
    ''' <param name="Group">Login a partir del grupo al que vamos a eliminar el miembro</param>
    Public Shared Sub RemoveMemberOfGroup(ByVal User As String, ByVal Group As String)
        'Primero obtenemos el DistinguishedName del objeto que queremos eliminar

        Dim entryGroupLogon_p As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)
        ' Works like RemoveUserMemberOfGroup, except that the object to remove is found by
        ' sAMAccountName in any class, such as a user, computer or group. When it does not exist,
        ' a message is shown and nothing changes.
        entryGroupLogon_p.Username = Settings.adminLogon
        entryGroupLogon_p.Password = Settings.adminPassword
        entryGroupLogon_p.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcherGroupLogOn_p As New DirectorySearcher(entryGroupLogon_p)

        Dim searcherUser_p As New DirectorySearcher(entryGroupLogon_p)
        searcherUser_p.Filter = "(&(sAMAccountName=" & EscapeFilterValue(User) & "))"
        searcherUser_p.SearchScope = SearchScope.Subtree

        Dim resultadosUser_p As SearchResultCollection = searcherUser_p.FindAll()
        If resultadosUser_p.Count = 0 Then
            MsgBox("Objeto no existe")
            Return
        End If

        Dim entryUser_p As New DirectoryEntry(resultadosUser_p(0).Path)

        ' Only the first object with that sAMAccountName is used. Its distinguishedName is read
        ' through an entry built from the path with no credentials.
        Dim DNUser As String = entryUser_p.Properties("distinguishedName").Value.ToString

        'Ahora obtenemos el grupo del que vamos a eliminar el miembro

        searcherGroupLogOn_p.Filter = "(&(objectClass=group) (cn=" & EscapeFilterValue(Group) & "))"
        searcherGroupLogOn_p.SearchScope = SearchScope.Subtree
        Dim resultadosGrupoLogon = searcherGroupLogOn_p.FindAll

        If resultadosGrupoLogon.Count > 0 Then
            Dim resultado3 As SearchResult
            Dim entryGroupLogOn As DirectoryEntry

            For Each resultado3 In resultadosGrupoLogon


                entryGroupLogOn = New DirectoryEntry(resultado3.Path)

                entryGroupLogOn.Username = Settings.adminLogon
                entryGroupLogOn.Password = Settings.adminPassword
                entryGroupLogOn.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                entryGroupLogOn.RefreshCache(New String() {"member"})
                ' Groups whose member attribute is empty after the refresh are skipped without a
                ' write.
                If entryGroupLogOn.Properties("member").Value Is Nothing Then Continue For

                If Not TypeOf (entryGroupLogOn.Properties("member").Value) Is String Then

                    Dim resultado As Object() = CType(entryGroupLogOn.Properties("member").Value, Object())
                    Dim resultado2(resultado.Length - 1) As String
                    ' If DNUser is not among the values, every value is added back and the commit
                    ' writes the same set again.
                    If (Not resultado Is Nothing) Then
                        entryGroupLogOn.Properties("member").Clear()
                        Dim i As Int32 = 0
                        For i = 0 To (resultado.Length - 1)

                            If resultado(i).ToString <> DNUser Then
                                entryGroupLogOn.Properties("member").Add(resultado(i))
                            End If

                        Next
                    End If

                ElseIf entryGroupLogOn.Properties("member").Value.ToString() = DNUser Then
                    entryGroupLogOn.Properties("member").Clear()
                End If


                Try
                    entryGroupLogOn.CommitChanges()
                Catch exp As System.UnauthorizedAccessException
                    MsgBox("No se tienen permisos para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                Catch exp As System.ArgumentException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                Catch exp As System.FormatException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & exp.Message)

                End Try
            Next
        Else : MsgBox("No encontrado grupo")
        End If
    End Sub

    ''' <summary>
    ''' Escapes the five characters that LDAP search filters reserve, backslash, asterisk, both
    ''' parentheses and NUL, as a backslash followed by two hex digits, and leaves every other
    ''' character unchanged. For example a*b(c) becomes a\2ab\28c\29. Nothing in gives Nothing out.
    ''' Every filter in this class passes its caller-supplied value through here, so the text is
    ''' matched literally.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        ' The builder starts at the input length, and each escaped character adds two more. A
        ' 5-character input with one asterisk, such as a*bcd, becomes the 7 characters a\2abcd.
        Dim sb As New System.Text.StringBuilder(value.Length)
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

    ''' <summary>
    ''' A COM interface declaration. Its fixed Guid lets a COM object be cast to it, and it exposes
    ''' the two signed 32-bit halves of a 64-bit directory value. GetGroupPropertyLargeInterval
    ''' reads the same two properties through the ActiveDs type.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute(), System.Runtime.InteropServices.Guid("9068270b-0939-11D1-8be1-00c04fd8d503")>
    Public Interface IADsLargeInteger
        Property HighPart() As Int32
        Property LowPart() As Int32
    End Interface

End Class
