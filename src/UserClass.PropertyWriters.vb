' Writes single attributes of Active Directory user accounts through System.DirectoryServices,
' sets a user's primary group, and checks whether a user exists. The user writers all follow the
' same path. They bind a root entry with the admin credentials from Settings and search the
' subtree for a user whose escaped sAMAccountName matches. They then rebind the first hit as its
' own DirectoryEntry with the same credentials, stage the change in that entry's property cache,
' and send it with CommitChanges. Nothing is shared between calls: each method builds its own
' entries and searcher. Problems are shown with MsgBox instead of being returned, so a caller only
' sees exceptions that a method does not catch.
Imports System.DirectoryServices
Imports System.Drawing.Imaging
Imports System.Management

Partial Public Class UserClass

    ''' <summary>
    ''' Replaces the whole value of one string attribute. It writes straight into the cache without
    ''' first loading the attribute. A missing user ends the call with a message and no change.
    ''' </summary>
    Public Shared Sub SetUserProperty(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As String)
        ' No path is given, so the entry binds to the default directory root, and the searcher
        ' below starts from there.
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        ' Secure makes the bind use the supplied admin account. Delegation lets that identity be
        ' passed on to other servers. The same pair is repeated on every entry this class opens.
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        ' The name goes through EscapeLdapFilterValue before it is put into the filter, so its
        ' characters stay part of the value and do not change the filter. objectClass=user keeps
        ' the match to user objects.
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        ' Subtree searches every container below the root, so a user in any nested OU is found.
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        ' No match means nothing to edit. The collection is disposed before the early return
        ' because FindAll results hold unmanaged resources.
        If result.Count = 0 Then
            result.Dispose()
            MsgBox("Error cargando " + UserProperty)
            Return
        End If

        ' Only the first match is used. If two users shared a sAMAccountName, the others would be
        ' ignored. The path string is read before the collection is disposed on the next line.
        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        ' The new entry does not inherit credentials from the root entry, so they are set again
        ' before the first property access binds it.
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Setting Value replaces every existing value of the attribute with this one. It stays
        ' pending in the local cache until CommitChanges.
        userEntry.Properties(UserProperty).Value = Datos

        ' Only the three listed exception types are turned into messages. Any other error from
        ' CommitChanges propagates to the caller.
        Try
            userEntry.CommitChanges()
        Catch ex As System.NullReferenceException
            MsgBox("Los datos han de tener algún valor para poder asignarlos a " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error de formato del dato a introducir en  " + UserProperty + ex.Message)
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tienes permisos para asignar este dato a " + UserProperty + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same lookup as SetUserProperty, but it loads the attribute from the server before writing.
    ''' It has no Try, so every commit error reaches the caller.
    ''' </summary>
    Public Shared Sub SetUserPropertyRefresh(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then
            result.Dispose()
            MsgBox("Error cargando" + UserProperty)
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' RefreshCache must come before the assignment. Reloading after it would overwrite the
        ' pending value with the server's copy, and nothing would be written.
        userEntry.RefreshCache(New String() {UserProperty})

        userEntry.Properties(UserProperty).Value = Datos

        userEntry.CommitChanges()
    End Sub

    ''' <summary>
    ''' Writes a Boolean attribute value. The provider converts it to the directory's boolean syntax
    ''' at commit time. ArgumentException and FormatException get the same message.
    ''' </summary>
    Public Shared Sub SetUserPropertyBool(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As Boolean)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then

            result.Dispose()
            MsgBox("Error cargando" + UserProperty)
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' A Boolean is stored as the single value, replacing whatever the attribute held.
        userEntry.Properties(UserProperty).Value = Datos

        Try
            userEntry.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("Error, No tienes permisos para asignar un booleano a " + UserProperty + ex.Message)
        Catch ex As System.ArgumentException
            MsgBox("Error, El argumento no es un booleano no se puede asignar a " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error, El argumento no es un booleano no se puede asignar a " + UserProperty + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Boolean writer that also reloads the attribute before writing. Apart from that step, its
    ''' messages and handling match SetUserPropertyBool.
    ''' </summary>
    Public Shared Sub SetUserPropertyBoolR(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As Boolean)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then
            result.Dispose()
            MsgBox("Error cargando" + UserProperty)
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The attribute is loaded first so that the assignment on the next line is what the commit
        ' sends.
        userEntry.RefreshCache(New String() {UserProperty})
        userEntry.Properties(UserProperty).Value = Datos

        Try
            userEntry.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("Error, No tienes permisos para asignar un booleano a " + UserProperty + ex.Message)
        Catch ex As System.ArgumentException
            MsgBox("Error, El argumento no es un booleano no se puede asignar a " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error, El argumento no es un booleano no se puede asignar a " + UserProperty + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an Integer attribute. It reloads the attribute first, then replaces its value.
    ''' </summary>
    Public Shared Sub SetUserPropertyInt(ByVal UserName As String, ByVal UserProperty As String, ByVal datos As Integer)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then

            result.Dispose()
            MsgBox("Error obteniendo dato")
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The reload is done before the assignment, in the same order as the other refreshing
        ' writers.
        userEntry.RefreshCache(New String() {UserProperty})
        userEntry.Properties(UserProperty).Value = datos
        Try
            userEntry.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tienes permisos para asignar este dato a " + UserProperty + ex.Message)
        Catch ex As System.ArgumentException
            MsgBox("El dato no tiene el formato requerido para poder asignarlo a " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("El dato no tiene el formato requerido para poder asignarse a " + UserProperty + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one value to a multi-valued attribute instead of replacing it. Existing values are
    ''' kept, so calling it twice with different strings leaves both.
    ''' </summary>
    Public Shared Sub SetUserPropertyInsert(ByVal UserName As String, ByVal UserProperty As String, ByVal datos As String, ByVal indice As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then

            result.Dispose()
            MsgBox("Error obteniendo dato")
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Add puts the string at the end of the attribute's value collection. Only this new value
        ' is added on commit.
        userEntry.Properties(UserProperty).Add(datos)
        Try
            userEntry.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tienes permisos para insertar objetos en " + UserProperty + ex.Message)
        Catch ex As System.ArgumentException
            MsgBox("El argumento no tiene el formato adecuado para insertarlo en " + UserProperty + ex.Message)
        Catch ex As System.Data.DuplicateNameException
            MsgBox("El objeto a insertar ya existe en " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("El objeto a insertar posee un formato no valido para " + UserProperty + ex.Message)
        Catch ex As System.IndexOutOfRangeException
            MsgBox("El objeto a insertar no entra en el rango de " + UserProperty + ex.Message)
        Finally
            ' The entry is closed whether the commit worked or not. After a caught exception, the
            ' method still returns normally.
            userEntry.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Removes every value of the attribute, leaving it empty on the server.
    ''' </summary>
    Public Shared Sub SetUserPropertyRemove(ByVal UserName As String, ByVal UserProperty As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then

            result.Dispose()
            MsgBox("Error obteniendo dato")
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim po As Integer
        ' Count is taken from the cache before the refresh. Reading Properties here already binds
        ' the entry with the credentials set above.
        po = userEntry.Properties(UserProperty).Count
        userEntry.RefreshCache(New String() {UserProperty})
        ' Clear empties the value collection after the reload. Committing an empty collection
        ' deletes all values of the attribute.
        userEntry.Properties(UserProperty).Clear()
        Try
            userEntry.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tiene permisos para eliminar los elementos de " + UserProperty + ex.Message)
        Catch ex As System.ArgumentNullException
            MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " + ex.Message)
        Finally
            userEntry.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Takes any object and hands it to the provider as the new value. The runtime type of dat
    ''' decides how it is converted.
    ''' </summary>
    Public Shared Sub setUserPropertyObject(ByVal UserName As String, ByVal UserProperty As String, ByVal dat As Object)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then
            result.Dispose()
            MsgBox("Error obteniendo dato")
            Return
        End If

        Dim userEntry As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        userEntry.Username = Settings.adminLogon
        userEntry.Password = Settings.adminPassword
        userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' Like the other writers, assigning Value replaces all existing values with dat.
        userEntry.Properties(UserProperty).Value = dat

        Try
            userEntry.CommitChanges()

        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tienes permisos para asignar este dato a " + UserProperty + ex.Message)
        Catch ex As System.ArgumentException
            MsgBox("El dato no tiene el formato requerido para poder asignarse a " + UserProperty + ex.Message)
        Catch ex As System.FormatException
            MsgBox("El dato no tiene el formato requerido para poder asignarse a" + UserProperty + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears an attribute like SetUserPropertyRemove does, but without reloading it first.
    ''' </summary>
    Public Shared Sub ClearUserProperty(ByVal UserName As String, ByVal UserProperty As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim result As SearchResultCollection = mySearcher.FindAll()

        If result.Count = 0 Then
            result.Dispose()
            MsgBox("Error obteniendo datos")
            Return
        End If

        Dim user As New DirectoryEntry(result.Item(0).Path)
        result.Dispose()
        user.Username = Settings.adminLogon
        user.Password = Settings.adminPassword
        user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        user.Properties(UserProperty).Clear()
        ' The inner Try handles commit errors. The outer Finally closes the entry after the inner
        ' block ends, whichever way it ends.
        Try
            Try
                user.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para eliminar los elementos de " + UserProperty + ex.Message)
            Catch ex As System.ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " + ex.Message)
            End Try
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No tienes permisos para realizar un borrado para " + UserProperty + ex.Message)
        Finally
            user.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Looks up a group by cn, reads its token, and writes that number into the user's
    ''' primaryGroupID. This makes the group the user's primary group.
    ''' </summary>
    Public Shared Sub setPrimaryGroup(ByVal Usuario As String, ByVal grupo As String)
        ' grupo primario
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        ' Groups are matched by cn, not sAMAccountName. The group's common name is the value to
        ' pass.
        mySearcher.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(grupo) + "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' FindOne returns the first matching group.
        Dim result As SearchResult = mySearcher.FindOne()
        Dim userGrupo As New DirectoryEntry(result.Path)
        ' primaryGroupToken is a constructed attribute. The server returns it only when it is
        ' named explicitly, which is why it is requested with RefreshCache.
        userGrupo.RefreshCache(New String() {"primaryGroupToken"}) ' Id del grupo
        ' The token is the group's relative identifier, an Integer. primaryGroupID expects that
        ' same number.
        Dim PrimaryID As Integer = CInt(userGrupo.Properties("primaryGroupToken").Value)

        ' The same searcher and root are reused for the user lookup by changing only the filter.
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(Usuario) + "))"
        mySearcher.SearchScope = SearchScope.Subtree
        Dim result2 As SearchResult = mySearcher.FindOne()
        Dim userUsuario As New DirectoryEntry(result2.Path)
        userUsuario.Username = Settings.adminLogon
        userUsuario.Password = Settings.adminPassword
        userUsuario.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The user's current primaryGroupID is loaded before the new value is set, so the pending
        ' value is not overwritten.
        userUsuario.RefreshCache(New String() {"primaryGroupID"}) ' refrescarlo
        userUsuario.Properties("primaryGroupID").Value = PrimaryID  ' Asignarlo 
        ' Shows the staged cache value next to the token before anything is committed. If they
        ' match, the assignment took effect locally.
        MsgBox(userUsuario.Properties("primaryGroupID").Value & " tiene que ser " & PrimaryID)
        Try
            userUsuario.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            'Necesitas permisos para establecer el grupo primario, solo si eres administrador
            MsgBox("Error, no tiene permisos para establecer el grupo primario del usuario " + ex.Message)
        Catch ex As System.ArgumentNullException
            MsgBox("Error, no se puede asignar un null como grupo primario del usuario " + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error, el formato del grupo que se quiere asignar al usuario no es aceptable " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one user object has this exact sAMAccountName, and False when
    ''' none does.
    ''' </summary>
    Public Shared Function UserExists(ByVal UserName As String) As Boolean
        Dim entry As New DirectoryEntry()
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mySearcher As New DirectorySearcher()
        mySearcher.SearchRoot = entry
        mySearcher.Filter = ("(&(objectClass=user)(sAMAccountName=" + (EscapeLdapFilterValue(UserName) + ("))")))
        ' Using disposes the result collection even though both branches return from inside the
        ' block.
        Using result As SearchResultCollection = mySearcher.FindAll()
            If (result.Count = 0) Then
                Return False
            Else
                Return True
            End If
        End Using
    End Function

    ' Esta función es la que tenemos que utilizar ahora que hay roaming
    Public Shared Function UserNameExists(ByVal UserName As String) As Boolean
        ' Matches either sAMAccountName or cn. For an account with cn "Sales Desk" and
        ' sAMAccountName "salesdesk", both "Sales Desk" and "salesdesk" return True, while
        ' UserExists only returns True for "salesdesk".
        Dim entry As New DirectoryEntry()
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mySearcher As New DirectorySearcher
        mySearcher.SearchRoot = entry
        ' The OR filter applies the same escaping to both comparisons. One user that matches on
        ' both counts is still a single result.
        mySearcher.Filter = "(&(objectClass=user) (|(sAMAccountName=" + EscapeLdapFilterValue(UserName) + ")(cn=" + EscapeLdapFilterValue(UserName) + ")))"
        Using result As SearchResultCollection = mySearcher.FindAll()
            If result.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Using
    End Function

End Class
