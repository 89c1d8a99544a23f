' Looks up Active Directory user objects and reads single attributes from them, binding with the
' credentials in Settings.adminLogon and Settings.adminPassword. Most methods follow one path:
' build a credentialed DirectoryEntry, hand it to a DirectorySearcher whose filter embeds the
' caller's value after passing it through EscaparFiltroLdap, run FindAll, take the first hit and
' read one attribute from that hit's DirectoryEntry. A search with no match yields a sentinel,
' which is "No hay Datos", an empty string or Nothing depending on the method. A fixed list of
' exception types is shown to the user with MsgBox instead of being rethrown. The methods keep no
' state of their own apart from reading Settings, so they can be called in any order.
Imports System.DirectoryServices
Partial Public Class UserClass

    '-----------------------------------------------------------------
    'PURPOSE: Get the user name of an Active Directory entry
    'PARAMETERS: One DirectoryEntry
    'RETURNS: A String containing the entry's user name
    '-----------------------------------------------------------------
    Public Shared Function GetUName(ByVal DirectoryE As DirectoryEntry) As String

        ' Returns the account name the entry was configured to authenticate with, taken from its
        ' Username property, and not an attribute read from the directory object the entry points
        ' to.
        GetUName = DirectoryE.Username

    End Function

    '-----------------------------------------------------------------
    'PURPOSE: Get the user's login name, given the user's DN
    'PARAMETERS: 
    '   The user's DN
    'RETURNS: The user's identifier string
    '-----------------------------------------------------------------
    Shared Function GetUserlogonN(ByVal UserDN As String) As String
        ' Declared before the Try so the Finally can reach it on every exit path; it stays Nothing
        ' if an exception occurs before FindAll assigns it.
        Dim rsAll As SearchResultCollection = Nothing
        Try
            ' Search for user
            Dim entry As New DirectoryEntry
            ' No Path is set, so the entry binds to the default domain and the Subtree search
            ' below covers that whole domain from its top.
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            ' Secure and Delegation are bit flags, and combining them with Or applies both to the
            ' bind.
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim ds As New DirectorySearcher(entry)
            ' Both terms inside (& ...) must hold. In Active Directory computer objects also carry
            ' objectClass user, so the class term alone does not exclude them.
            ds.Filter = "(&(objectClass=user) (distinguishedName=" + EscaparFiltroLdap(UserDN) + "))"
            ds.SearchScope = SearchScope.Subtree
            Dim rs As SearchResult
            ' FindAll runs the query on the server here, and Count is read from the collection it
            ' returns.
            rsAll = ds.FindAll
            If rsAll.Count = 0 Then
                ' "No hay Datos" is the sentinel for "not found", so callers must compare against
                ' this text rather than test for Nothing or an empty string.
                Return "No hay Datos"
            Else
                ' Only the first hit is used. A distinguishedName identifies one object, so at
                ' most one match is expected.
                rs = rsAll.Item(0)
            End If
            ' When the object has no sAMAccountName, Value is Nothing and the same sentinel as for
            ' no match is returned, so a caller cannot tell the two cases apart.
            If rs.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                Return rs.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString()
            Else
                Return "No hay Datos"
            End If
        Catch excepciónAcceso As System.AccessViolationException
            ' Each handler only shows a message and then leaves the function without a Return, so
            ' the caller receives Nothing instead of the sentinel string. Exception types not
            ' listed here propagate to the caller.
            MsgBox("Error al acceder al nombre de login del usuario, No tienes permisos para obtener el nombre de login del usuario " & excepciónAcceso.Message)
        Catch excepcionCancelacion As System.OperationCanceledException
            MsgBox("Error al acceder al nombre de login del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & excepcionCancelacion.Message)
        Catch excepcioAbortada As System.Data.OperationAbortedException
            MsgBox("Error al acceder al nombre de login del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & excepcioAbortada.Message)
        Catch excepcionMemoria As System.OutOfMemoryException
            MsgBox("Error al acceder al nombre de login del usuario, La memoria está totalmente ocupada " & excepcionMemoria.Message)
        Catch excepcionCampo As System.FieldAccessException
            MsgBox("Error al acceder al nombre de login del usuario, Error al acceder a al ubicación física del dato " & excepcionCampo.Message)
        Catch excepcionCampoN As System.MissingFieldException
            MsgBox("Error al acceder al nombre de login del usuario, Error al acceder a al ubicación física del dato, no existe " & excepcionCampoN.Message)
        Finally
            ' Finally also runs after the Return statements inside the Try, so the collection is
            ' disposed on every exit path, including success, no match and a propagating
            ' exception.
            If rsAll IsNot Nothing Then rsAll.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow and sentinel rules as GetUserlogonN but matches on cn. A cn is unique
    ''' only within its container, so users in different OUs can share one, and only the first
    ''' result the server returns decides the answer.
    ''' </summary>
    Shared Function GetUserlogonNCN(ByVal UserCN As String) As String
        Dim rsAll As SearchResultCollection = Nothing
        Try
            ' Search for user
            Dim entry As New DirectoryEntry
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim ds As New DirectorySearcher(entry)
            ' UserCN is compared with cn here, not distinguishedName, so callers must pass the
            ' common name.
            ds.Filter = "(&(objectClass=user) (cn=" + EscaparFiltroLdap(UserCN) + "))"
            ds.SearchScope = SearchScope.Subtree
            Dim rs As SearchResult
            rsAll = ds.FindAll
            If rsAll.Count = 0 Then
                Return "No hay Datos"
            Else
                rs = rsAll.Item(0)
            End If
            If rs.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                Return rs.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString()
            Else
                Return "No hay Datos"
            End If
        Catch excepciónAcceso As System.AccessViolationException
            MsgBox("Error al acceder al nombre canónico del usuario, No tienes permisos para obtener el nombre canónico del usuario " & excepciónAcceso.Message)
        Catch excepcionCancelacion As System.OperationCanceledException
            MsgBox("Error al acceder al nombre canónico del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & excepcionCancelacion.Message)
        Catch excepcioAbortada As System.Data.OperationAbortedException
            MsgBox("Error al acceder al nombre canónico del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & excepcioAbortada.Message)
        Catch excepcionMemoria As System.OutOfMemoryException
            MsgBox("Error al acceder al nombre canónico del usuario, La memoria está totalmente ocupada " & excepcionMemoria.Message)
        Catch excepcionCampo As System.FieldAccessException
            MsgBox("Error al acceder al nombre canónico del usuario, Error al acceder a al ubicación física del dato " & excepcionCampo.Message)
        Catch excepcionCampoN As System.MissingFieldException
            MsgBox("Error al acceder al nombre canónico del usuario, Error al acceder a al ubicación física del dato, no existe " & excepcionCampoN.Message)
        Finally
            If rsAll IsNot Nothing Then rsAll.Dispose()
        End Try
    End Function

    '-----------------------------------------------------------------
    'PURPOSE: Bind to a directory entry
    'PARAMETERS: None
    'RETURNS: A DirectoryEntry pointing to the configured AD root
    '-----------------------------------------------------------------
    Public Shared Function GetDirectoryEntry() As DirectoryEntry
        ' Unlike the search methods, this one sends no query and only prepares an entry for the
        ' caller to use.
        Try
            Dim directory As New DirectoryEntry
            directory.Username = Settings.adminLogon
            directory.Password = Settings.adminPassword
            directory.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            directory.Path = "LDAP://" + Settings.ldapServerName + "/" + Settings.ADRoot
            directory.Username = Settings.adminLogon
            directory.Password = Settings.adminPassword
            directory.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Setting these properties does not contact the server, because DirectoryEntry binds
            ' on first use. Connection and logon errors therefore surface in the caller, not in
            ' the handlers below.
            Return directory
        Catch excepciónAcceso As System.AccessViolationException
            ' After a handled exception the function ends without a Return and yields Nothing, so
            ' callers should check the result before using it.
            MsgBox("Error al acceder al directorio activo, No tienes permisos para obtener la entrada genérica de directorio activo " & excepciónAcceso.Message)
        Catch excepcionCancelacion As System.OperationCanceledException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & excepcionCancelacion.Message)
        Catch excepcioAbortada As System.Data.OperationAbortedException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & excepcioAbortada.Message)
        Catch excepcionMemoria As System.OutOfMemoryException
            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " & excepcionMemoria.Message)
        Catch excepcionCampo As System.FieldAccessException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " & excepcionCampo.Message)
        Catch excepcionCampoN As System.MissingFieldException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " & excepcionCampoN.Message)
        End Try

    End Function

    ''' <summary>
    ''' SearchScope is not set, so the DirectorySearcher default, Subtree, applies. As in the other
    ''' lookups, root has no Path, so the search covers the default domain.
    ''' </summary>
    Public Shared Function getUserDirectoryEntry(ByVal UserName As String) As DirectoryEntry
        Dim resultados As SearchResultCollection = Nothing
        Try
            Dim root As New DirectoryEntry
            root.Username = Settings.adminLogon
            root.Password = Settings.adminPassword
            root.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' create search object
            Dim search As New DirectorySearcher
            ' set the search filter
            search.SearchRoot = root
            ' sAMAccountName is unique within a domain, so a match normally yields a single user.
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(UserName) + "))"
            Dim userDirectoryEntry As DirectoryEntry
            ' The collection is assigned before any Return, so the Finally below can dispose it on
            ' both the no-match path and the found path.
            resultados = search.FindAll

            ' Nothing is returned when no account matches. The returned entry comes from the
            ' search result and carries the admin credentials set on root.
            If resultados.Count = 0 Then
                Return Nothing
            End If
            ' Index 0 is safe here because the Count check above has already returned on an empty
            ' result.
            userDirectoryEntry = resultados.Item(0).GetDirectoryEntry()
            Return userDirectoryEntry
        Catch excepciónAcceso As System.AccessViolationException
            MsgBox("Error al acceder al directorio activo, No tienes permisos para obtener la entrada de directorio activo " & excepciónAcceso.Message)
        Catch excepcionCancelacion As System.OperationCanceledException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & excepcionCancelacion.Message)
        Catch excepcioAbortada As System.Data.OperationAbortedException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & excepcioAbortada.Message)
        Catch excepcionMemoria As System.OutOfMemoryException
            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " & excepcionMemoria.Message)
        Catch excepcionCampo As System.FieldAccessException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " & excepcionCampo.Message)
        Catch excepcionCampoN As System.MissingFieldException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " & excepcionCampoN.Message)
        Finally
            ' The Finally runs after the Return value has been taken, so the entry is already in
            ' hand when the collection is disposed. The caller holds the returned entry from then
            ' on.
            If resultados IsNot Nothing Then resultados.Dispose()
        End Try
    End Function

    '-----------------------------------------------------------------
    'PURPOSE: Get the DN of the given user
    'PARAMETERS: Username
    'RETURNS: The user's DN
    '-----------------------------------------------------------------
    Public Shared Function GetUserDN(ByVal UserName As String) As String
        ' Unlike the other lookups, the filter below has no objectClass term, so any object with a
        ' matching sAMAccountName can be returned, such as a group or a computer. The search and
        ' the disposal sit outside the Try, so errors from FindAll reach the caller directly.
        Dim root As New DirectoryEntry
        root.Username = Settings.adminLogon
        root.Password = Settings.adminPassword
        root.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create search object
        Dim search As New DirectorySearcher(root)
        ' set the search filter
        search.Filter = "(&(sAMAccountName=" + EscaparFiltroLdap(UserName) + "))"
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        Dim result As SearchResult
        results = search.FindAll
        ' Without a Finally in this method, each exit path disposes the collection itself, and the
        ' empty string is the not-found result.
        If results.Count = 0 Then
            results.Dispose()
            Return ""
        Else
            result = results(0)
        End If
        results.Dispose()
        Dim userDN As String
        Try
            ' The DN comes back as a string. For example, a user in OU Staff might yield
            ' "CN=Ana,OU=Staff,DC=corp,DC=local".
            userDN = result.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
        Catch excepciónAcceso As System.AccessViolationException
            MsgBox("Error al acceder a la dirección del usuario, No tienes permisos para acceder a la información que dice la dirección del usuario " & excepciónAcceso.Message)
        Catch excepcionCancelacion As System.OperationCanceledException
            MsgBox("Error al acceder a la dirección del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & excepcionCancelacion.Message)
        Catch excepcioAbortada As System.Data.OperationAbortedException
            MsgBox("Error al acceder a la dirección del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & excepcioAbortada.Message)
        Catch excepcionMemoria As System.OutOfMemoryException
            MsgBox("Error al acceder a la dirección del usuario, La memoria está totalmente ocupada " & excepcionMemoria.Message)
        Catch excepcionCampo As System.FieldAccessException
            MsgBox("Error al acceder a la dirección del usuario, Error al acceder a al ubicación física del dato " & excepcionCampo.Message)
        Catch excepcionCampoN As System.MissingFieldException
            MsgBox("Error al acceder a la dirección del usuario, Error al acceder a al ubicación física del dato, no existe " & excepcionCampoN.Message)
        End Try
        ' When one of the handled exceptions interrupted the read, userDN was never assigned and
        ' the method returns Nothing rather than "".
        Return userDN
    End Function

    '-----------------------------------------------------------------
    'PURPOSE: Retrieve any property of an Active Directory User object.
    '   This function does not preserve types, the result is always a string. 
    '   For example, it would fail for Integer8
    'PARAMETERS: UserName is the user's logon ID,
    '   UserProperty is any built-in Active Directory user property name
    'RETURNS: A string containing the value of the property
    '-----------------------------------------------------------------
    Shared Function GetUserProperty(ByVal UserName As String, ByVal UserProperty As String) As String
        ' GetUserProperty("jdoe", "mail") searches for a user whose sAMAccountName is jdoe and
        ' returns that user's mail value as text. It returns "" when either the user or the
        ' attribute is missing.
        Dim root As New DirectoryEntry
        root.Username = Settings.adminLogon
        root.Password = Settings.adminPassword
        root.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create search object
        Dim search As New DirectorySearcher(root)
        ' must be a user, and must have the given username
        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(UserName) + "))"
        ' Subtree makes the search cover every container under the default domain root, not only
        ' its top level.
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        Dim result As SearchResult
        results = search.FindAll
        ' An empty result is handled before indexing, because results(0) on an empty collection
        ' would throw.
        If results.Count = 0 Then
            results.Dispose()
            Return ""
        Else
            result = results(0)
        End If
        results.Dispose()

        ' Value is Nothing when the attribute is not set on the object, and that case returns "",
        ' the same result as "user not found".
        If result.GetDirectoryEntry.Properties(UserProperty).Value IsNot Nothing Then
            Try
                ' The result is assigned to the function name rather than returned. If one of the
                ' handlers below fires, that assignment never happens and the function yields
                ' Nothing.
                GetUserProperty = result.GetDirectoryEntry.Properties(UserProperty).Value.ToString
            Catch excepciónFormato As System.FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " + UserProperty + excepciónFormato.Message)
            Catch excepciónAcceso As System.AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " + UserProperty + excepciónAcceso.Message)
            Catch excepciónLímites As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserProperty + excepciónLímites.Message)
            Catch excepcionCancelacion As System.OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + UserProperty + excepcionCancelacion.Message)
            Catch excepcioAbortada As System.Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + UserProperty + excepcioAbortada.Message)
            Catch excepcionMemoria As System.OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " + UserProperty + excepcionMemoria.Message)
            Catch excepcionCampo As System.FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " + UserProperty + excepcionCampo.Message)
            Catch excepcionCampoN As System.MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " + UserProperty + excepcionCampoN.Message)
            End Try
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The lookup key is givenName, which many users can share. The first result the server returns
    ''' decides whose attribute is read, so the answer is only predictable when the first name is
    ''' unique in the directory.
    ''' </summary>
    Shared Function GetUserPropertyGN(ByVal GivenName As String, ByVal UserProperty As String) As String
        Dim root As New DirectoryEntry
        root.Username = Settings.adminLogon
        root.Password = Settings.adminPassword
        root.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create search object
        Dim search As New DirectorySearcher(root)
        ' must be a user, and must have the given first name
        search.Filter = "(&(objectClass=user) (givenName=" + EscaparFiltroLdap(GivenName) + "))"
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection
        Dim result As SearchResult
        ' The search runs here and, as in GetUserProperty, the collection is disposed explicitly
        ' on both branches that follow instead of in a Finally.
        results = search.FindAll
        If results.Count = 0 Then
            results.Dispose()
            Return ""
        Else
            result = results(0)
        End If
        results.Dispose()

        ' An unset attribute yields "", the same as no matching user, so callers cannot tell which
        ' lookup step failed.
        If result.GetDirectoryEntry.Properties(UserProperty).Value IsNot Nothing Then
            Try
                ' A value of any type is turned into text with ToString. When a handled exception
                ' occurs, this assignment is skipped and the function yields Nothing.
                GetUserPropertyGN = result.GetDirectoryEntry.Properties(UserProperty).Value.ToString
            Catch excepciónFormato As System.FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " + UserProperty + excepciónFormato.Message)
            Catch excepciónAcceso As System.AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " + UserProperty + excepciónAcceso.Message)
            Catch excepciónLímites As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserProperty + excepciónLímites.Message)
            Catch excepcionCancelacion As System.OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + UserProperty + excepcionCancelacion.Message)
            Catch excepcioAbortada As System.Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + UserProperty + excepcioAbortada.Message)
            Catch excepcionMemoria As System.OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " + UserProperty + excepcionMemoria.Message)
            Catch excepcionCampo As System.FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " + UserProperty + excepcionCampo.Message)
            Catch excepcionCampoN As System.MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " + UserProperty + excepcionCampoN.Message)
            End Try
        Else
            Return ""
        End If
    End Function
End Class
