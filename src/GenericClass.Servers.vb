' Queries Active Directory through System.DirectoryServices to list server names and Exchange
' administrative group names for the shared GenericClass. Most methods bind to RootDSE with the
' admin credentials from Settings, read configurationNamingContext, and run a subtree search under
' the configuration partition. BuscarServidoresGeneral instead searches the default domain for
' Windows Server computers by name prefix. Each result is reduced to its cn string, and a fixed
' set of exception types is reported with MsgBox rather than rethrown. CargarServidoresExchMove
' reads the organization's mixed-mode flag to choose between a search scoped to one admin group
' and a plain call to CargarServidoresExch.
Imports System.DirectoryServices

Partial Public Class GenericClass

    ''' <summary>
    ''' Returns the cn of each object in the configuration partition that is both a server and an
    ''' msExchExchangeServer; when the search finds nothing, the list comes back empty.
    ''' </summary>
    Public Shared Function CargarServidoresGeneral() As List(Of String)
        Dim ListServidores As New List(Of String)
        Dim searchResult As SearchResult
        Dim searchResultCol As SearchResultCollection
        Dim searchEntry As DirectoryEntry

        ' Credentials and flags are set on the RootDSE entry before any property is read, because
        ' the first Properties access is what binds it.
        Dim rootEntry As New DirectoryEntry("LDAP://RootDSE")
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        ' Secure asks for Windows authentication with the given account, and Delegation allows
        ' those credentials to be forwarded to other servers during the operation.
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim configPath As String = "LDAP://" + rootEntry.Properties("configurationNamingContext").Value

        ' The search root gets the same credentials and flags explicitly through its constructor;
        ' they are not taken from rootEntry.
        searchEntry = New DirectoryEntry(configPath, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim ADSearcher As New DirectorySearcher(searchEntry)
        ' Both objectClass clauses must match, so only server objects that also carry the Exchange
        ' server class are returned.
        ADSearcher.Filter = "(&(objectClass=server) (objectClass=msExchExchangeServer))"
        ADSearcher.SearchScope = SearchScope.Subtree
        searchResultCol = ADSearcher.FindAll()
        For Each searchResult In searchResultCol
            ' The Try is inside the loop, so a result that raises one of the listed exceptions is
            ' reported and skipped while the remaining results are still collected; any other
            ' exception type leaves the method.
            Try
                ' GetDirectoryEntry opens each result's own directory object just to read its cn;
                ' a result with no cn gives a Nothing Value, and the ToString call then throws an
                ' exception that none of the handlers below catch.
                Dim CadenaUnit As String = searchResult.GetDirectoryEntry.Properties("cn").Value.ToString
                ListServidores.Add(CadenaUnit)
            Catch exFormat As FormatException
                MsgBox("Error del acceso a los servidores directorio activo, Error de formato del nombre de servidor a obtener  " & exFormat.Message)
            Catch exAccess As AccessViolationException
                MsgBox("Error del acceso a los servidores directorio activo, No tienes permisos para acceder a los servidores " & exAccess.Message)
            Catch exOutRange As ArgumentOutOfRangeException
                MsgBox("Error del acceso a los servidores directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & exOutRange.Message)
            Catch exOperCanc As OperationCanceledException
                MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & exOperCanc.Message)
            Catch exOper As Data.OperationAbortedException
                MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & exOper.Message)
            Catch exOutMemory As OutOfMemoryException
                MsgBox("Error del acceso a los servidores directorio activo, La memoria está totalmente ocupada " & exOutMemory.Message)
            Catch exFieldAccess As FieldAccessException
                MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato " & exFieldAccess.Message)
            Catch exMissField As MissingFieldException
                MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato, no existe " & exMissField.Message)
            End Try
        Next
        ' The result collection is released first, then the searcher, then the two entries it was
        ' built on.
        searchResultCol.Dispose()
        ADSearcher.Dispose()
        searchEntry.Dispose()
        rootEntry.Dispose()
        Return ListServidores
    End Function

    ''' <summary>
    ''' Finds Windows Server computer accounts in the default domain whose cn starts with ToSearch
    ''' and returns their names.
    ''' </summary>
    Public Shared Function BuscarServidoresGeneral(ByVal ToSearch As String) As List(Of String)
        Dim ListServidores As New List(Of String)
        ' A DirectoryEntry with no path binds to the default naming context of the current domain,
        ' so this search covers domain computer objects, not the configuration partition used by
        ' the other methods.
        Dim searchEntry As New DirectoryEntry
        searchEntry.Username = Settings.adminLogon
        searchEntry.Password = Settings.adminPassword
        searchEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim ADSearcher As New DirectorySearcher(searchEntry)
        ' ToSearch is escaped before the trailing * is added, so the wildcard applies only after
        ' the prefix: "WEB" gives (cn=WEB*), while "WEB*" gives (cn=WEB\2a*), matching only names
        ' that literally begin with WEB*. Nothing gives (cn=*), which matches every Windows Server
        ' computer.
        ADSearcher.Filter = "(&(objectClass=computer)(operatingSystem=windows server*)(cn=" & EscaparFiltroLdap(ToSearch) & "*))"
        ADSearcher.SearchScope = SearchScope.Subtree

        Dim searchResult As SearchResult
        Dim searchResultCol As SearchResultCollection = ADSearcher.FindAll()
        ' With zero results the loop is skipped and the empty list is returned.
        If searchResultCol.Count > 0 Then
            For Each searchResult In searchResultCol
                Try
                    ListServidores.Add(searchResult.GetDirectoryEntry.Properties("cn").Value.ToString)
                Catch exFormat As FormatException
                    MsgBox("Error del acceso a los servidores directorio activo, Error de formato del nombre de servidor a obtener  " & exFormat.Message)
                Catch exAccess As AccessViolationException
                    MsgBox("Error del acceso a los servidores directorio activo, No tienes permisos para acceder a los servidores " & exAccess.Message)
                Catch exOutRange As ArgumentOutOfRangeException
                    MsgBox("Error del acceso a los servidores directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & exOutRange.Message)
                Catch exOperCanc As OperationCanceledException
                    MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & exOperCanc.Message)
                Catch exOper As Data.OperationAbortedException
                    MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & exOper.Message)
                Catch exOutMemory As OutOfMemoryException
                    MsgBox("Error del acceso a los servidores directorio activo, La memoria está totalmente ocupada " & exOutMemory.Message)
                Catch exFieldAccess As FieldAccessException
                    MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato " & exFieldAccess.Message)
                Catch exMissField As MissingFieldException
                    MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato, no existe " & exMissField.Message)
                End Try
            Next
        End If
        searchResultCol.Dispose()


        Return ListServidores
    End Function

    ''' <summary>
    ''' Escapes the LDAP filter special characters in a value so it is matched literally inside a
    ''' filter assertion; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscaparFiltroLdap(ByVal valor As String) As String
        If valor Is Nothing Then Return ""
        ' Backslash must be replaced first; done later it would re-escape the backslashes produced
        ' by the other replacements, turning "(" into \5c28 instead of \28. Example: "a*(b)"
        ' becomes "a\2a\28b\29".
        Return valor.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function


    ''' <summary>
    ''' Returns the cn of each msExchExchangeServer in the configuration partition whose serverRole
    ''' equals 0; CargarServidoresExchMove also falls back to this list.
    ''' </summary>
    Public Shared Function CargarServidoresExch() As List(Of String)
        Dim ListServidores As New List(Of String)
        Dim searchResult As SearchResult
        Dim searchResultCol As SearchResultCollection
        Dim searchEntry As DirectoryEntry

        Dim rootEntry As New DirectoryEntry("LDAP://RootDSE")
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim configPath As String = "LDAP://" + rootEntry.Properties("configurationNamingContext").Value

        searchEntry = New DirectoryEntry(configPath, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim ADSearcher As New DirectorySearcher(searchEntry)
        ' Same search root as CargarServidoresGeneral, but the filter selects only on the Exchange
        ' class and the serverRole value.
        ADSearcher.Filter = "(&(objectClass=msExchExchangeServer)(serverRole=0))"
        ADSearcher.SearchScope = SearchScope.Subtree
        searchResultCol = ADSearcher.FindAll()

        If searchResultCol.Count > 0 Then
            ' The Try wraps the whole loop, unlike in CargarServidoresGeneral: the first handled
            ' exception stops collection, and the list keeps only the names gathered before it.
            Try
                For Each searchResult In searchResultCol
                    Dim CadenaUnit As String = searchResult.GetDirectoryEntry.Properties("cn").Value.ToString
                    ListServidores.Add(CadenaUnit)
                Next
            Catch exFormat As FormatException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Error de formato del nombre de servidor a obtener  " & exFormat.Message)
            Catch exAccess As AccessViolationException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, No tienes permisos para acceder a los servidores " & exAccess.Message)
            Catch exOutRange As ArgumentOutOfRangeException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & exOutRange.Message)
            Catch exOperCanc As OperationCanceledException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & exOperCanc.Message)
            Catch exOper As Data.OperationAbortedException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & exOper.Message)
            Catch exOutMemory As OutOfMemoryException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, La memoria está totalmente ocupada " & exOutMemory.Message)
            Catch exFieldAccess As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " & exFieldAccess.Message)
            Catch exMissField As MissingFieldException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato, no existe " & exMissField.Message)
            End Try
        End If
        searchResultCol.Dispose()

        Return ListServidores
    End Function

    ''' <summary>
    ''' In a mixed-mode organization, lists the serverRole-0 Exchange servers under the
    ''' administrative group whose cn equals AdminGroup. Otherwise it returns CargarServidoresExch's
    ''' full list and ignores AdminGroup.
    ''' </summary>
    Public Shared Function CargarServidoresExchMove(ByVal AdminGroup As String) As List(Of String)
        Dim ListServidores As New List(Of String)
        'Primero buscamos si es un entorno Exchange 2003 o Exchange 2007...
        Dim searchExch2007 As SearchResult
        Dim searchEntryExch2007 As DirectoryEntry

        Dim rootEntryExch2007 As New DirectoryEntry("LDAP://RootDSE")
        rootEntryExch2007.Username = Settings.adminLogon
        rootEntryExch2007.Password = Settings.adminPassword
        rootEntryExch2007.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim configPath As String = "LDAP://" + rootEntryExch2007.Properties("configurationNamingContext").Value

        ' This configuration-partition entry is the search root for both the organization lookup
        ' and the admin group lookup below.
        searchEntryExch2007 = New DirectoryEntry(configPath, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim ADSearcher As New DirectorySearcher(searchEntryExch2007)
        ' FindOne returns the first organization container found, or Nothing when there is none.
        ADSearcher.Filter = "(&(objectClass=msExchOrganizationContainer))"
        ADSearcher.SearchScope = SearchScope.Subtree
        searchExch2007 = ADSearcher.FindOne()
        ' AndAlso keeps the property read from running on Nothing. CBool of a missing
        ' msExchMixedMode value (Nothing) is False, so an organization without the attribute takes
        ' the Else branch, the same as one where it is False.
        If searchExch2007 IsNot Nothing AndAlso CBool(searchExch2007.GetDirectoryEntry.Properties("msExchMixedMode").Value) Then
            'Estamos en mixto Exch2003/Exch2007
            Dim searchResultAdmin As SearchResult
            Dim searchResultColAdmin As SearchResultCollection

            ' Admin groups are looked up across the whole configuration partition, not just under
            ' the organization container found above.
            Dim ADSearcherAdmin As New DirectorySearcher(searchEntryExch2007)
            ADSearcherAdmin.Filter = "(&(objectClass=msExchAdminGroup))"
            ADSearcherAdmin.SearchScope = SearchScope.Subtree
            searchResultColAdmin = ADSearcherAdmin.FindAll 'ME DEVUELVE LOS OBJETOS BUSCADOS

            For Each searchResultAdmin In searchResultColAdmin
                ' Each group's cn is compared to AdminGroup for equality. If several groups share
                ' that name, each one is searched and its servers are appended to the same list,
                ' so names can repeat.
                If searchResultAdmin.GetDirectoryEntry.Properties("cn").Value.ToString = AdminGroup Then
                    ' Binding to the matching group's own path makes the next subtree search cover
                    ' only servers under that group.
                    Dim adminGroupEntry As New DirectoryEntry(searchResultAdmin.Path, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)
                    Dim ADSearcherServer As New DirectorySearcher(adminGroupEntry)
                    ADSearcherServer.Filter = "(&(objectClass=msExchExchangeServer)(serverRole=0))"
                    ADSearcherServer.SearchScope = SearchScope.Subtree
                    Dim searchResultServer As SearchResultCollection = ADSearcherServer.FindAll
                    ' A handled exception ends collection for this group only; the outer loop then
                    ' goes on to the next admin group.
                    Try
                        For Each searchResult As SearchResult In searchResultServer
                            Dim CadenaUnit As String = searchResult.GetDirectoryEntry.Properties("cn").Value.ToString
                            ListServidores.Add(CadenaUnit)
                        Next
                    Catch exFormat As FormatException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error de formato del nombre de servidor a obtener  " & exFormat.Message)
                    Catch exAccess As AccessViolationException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, No tienes permisos para acceder a los servidores " & exAccess.Message)
                    Catch exOutRange As ArgumentOutOfRangeException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & exOutRange.Message)
                    Catch exOperCanc As OperationCanceledException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & exOperCanc.Message)
                    Catch exOper As Data.OperationAbortedException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & exOper.Message)
                    Catch exOutMemory As OutOfMemoryException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, La memoria está totalmente ocupada " & exOutMemory.Message)
                    Catch exFieldAccess As FieldAccessException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato " & exFieldAccess.Message)
                    Catch exMissField As MissingFieldException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato, no existe " & exMissField.Message)
                    End Try
                    ' Per-group objects are disposed inside the loop, so each matching group
                    ' releases its results, searcher and entry before the next group is examined.
                    searchResultServer.Dispose()
                    ADSearcherServer.Dispose()
                    adminGroupEntry.Dispose()
                End If
            Next
            searchResultColAdmin.Dispose()
            ADSearcherAdmin.Dispose()
        Else
            ' The list returned by CargarServidoresExch replaces the empty list created at the
            ' start.
            ListServidores = CargarServidoresExch()


        End If
        Return ListServidores
    End Function

    ''' <summary>
    ''' Returns the cn of each msExchAdminGroup in the configuration partition; these are the same
    ''' values CargarServidoresExchMove compares AdminGroup against.
    ''' </summary>
    Public Shared Function CargarGruposAdmin() As List(Of String)

        Dim LitGruposAdmin As New List(Of String)
        Dim searchGruposAdmin As SearchResult
        Dim searchGruposAdminCol As SearchResultCollection
        Dim searchEntry As DirectoryEntry

        Dim rootEntry As New DirectoryEntry("LDAP://RootDSE")
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim configPath As String = "LDAP://" + rootEntry.Properties("configurationNamingContext").Value

        searchEntry = New DirectoryEntry(configPath, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim ADSearcher As New DirectorySearcher(searchEntry)
        ' The single-clause filter needs no outer & wrapper, unlike the equivalent filter in
        ' CargarServidoresExchMove.
        ADSearcher.Filter = "(objectClass=msExchAdminGroup)"
        ADSearcher.SearchScope = SearchScope.Subtree
        searchGruposAdminCol = ADSearcher.FindAll()
        ' The Return is inside the Try, so the filled list comes back only when every group is
        ' read without a handled exception; after a handler runs, execution falls through to End
        ' Function.
        Try
            For Each searchGruposAdmin In searchGruposAdminCol
                ' A group without cn makes ToString throw an exception that no handler here
                ' catches, so it leaves the method.
                LitGruposAdmin.Add(searchGruposAdmin.GetDirectoryEntry.Properties("cn").Value.ToString)
            Next
            Return LitGruposAdmin
        Catch exFormat As FormatException
            MsgBox("Error del acceso a los grupos administrativos, Error de formato del nombre de grupo Administrativo a obtener  " & exFormat.Message)
        Catch exAccess As AccessViolationException
            MsgBox("Error del acceso a los grupos administrativos, No tienes permisos para acceder a los grupos Administrativos " & exAccess.Message)
        Catch exOutRange As ArgumentOutOfRangeException
            MsgBox("Error del acceso a los grupos administrativos, Se ha intentado obtener un dato con un índice fuera de rango " & exOutRange.Message)
        Catch exOperCanc As OperationCanceledException
            MsgBox("Error del acceso a los grupos administrativos, Se está intentando obtener un dato involucrado en una operación cancelada " & exOperCanc.Message)
        Catch exOper As Data.OperationAbortedException
            MsgBox("Error del acceso a los grupos administrativos, Se está intentando obtener un dato involucrado en una operación abortada " & exOper.Message)
        Catch exOutMemory As OutOfMemoryException
            MsgBox("Error del acceso a los grupos administrativos, La memoria está totalmente ocupada " & exOutMemory.Message)
        Catch exFieldAccess As FieldAccessException
            MsgBox("Error del acceso a los grupos administrativos, Error al acceder a al ubicación física del dato " & exFieldAccess.Message)
        Catch exMissField As MissingFieldException
            MsgBox("Error del acceso a los grupos administrativos, Error al acceder a al ubicación física del dato, no existe " & exMissField.Message)
        End Try

    End Function

End Class
