' Translates between forms of directory object identity (canonical name, distinguished name, logon
' name in sAMAccountName, and the Name attribute), finds the distinguished name of a mailbox
' store, and moves an account to another container. Each routine builds a DirectoryEntry from the
' class's shared adminLogon and adminPassword with Secure plus Delegation authentication. It then
' either runs a DirectorySearcher or binds directly to a path, and reads one attribute from the
' first or matching result. The routines keep no state between calls, and GetDN and GetlogonN map
' in opposite directions between distinguishedName and sAMAccountName. Only the exception types
' listed in each Catch are reported through MsgBox; any other exception reaches the caller.
Imports System.Data.SqlClient
Imports dmn = System.Directoryservices
Imports System.Management
Imports System.Management.ManagementObjectCollection
Imports System.Management.ManagementClass
Imports System.Management.ManagementBaseObject
Imports Microsoft.Win32.RegistryKey
Imports System.Management.ManagementObject
Partial Public Class GenericClass

    ''' <summary>
    ''' Returns the distinguishedName of the mailbox store whose cn equals mailbox, found under the
    ''' server object whose cn equals server. It reads configurationNamingContext from RootDSE and
    ''' searches that partition for every object of category msExchExchangeServer. For each server
    ''' whose cn matches, it passes that server's distinguishedName to GetMailBoxStores. The first
    ''' store whose cn matches is returned at once, and the Return inside the Try still runs the
    ''' Finally disposals. When nothing matches, DN was never assigned and the function returns
    ''' Nothing, not an empty string.
    ''' </summary>
    Shared Function GetMailBoxStoreName(ByVal server As Object, ByVal mailbox As Object) As String
        Dim DN As String
        Dim newldapSearchAddres As String
        Dim mailboxobject As String
        Dim ConfigurationContainerEntry As dmn.DirectoryEntry
        Dim dsPathContainerEntry As dmn.DirectoryEntry
        Dim configurationContainerSearcher As dmn.DirectorySearcher
        Dim configurationContainerSearchresult As dmn.SearchResult
        Dim resultSearchConfigurationAllServers As Object
        Dim dsPathMBResultEntry As dmn.SearchResult
        Dim StoresResult As Object
        Dim selectedServer As String
        mailboxobject = mailbox

        ConfigurationContainerEntry = New dmn.DirectoryEntry("LDAP://RootDSE")
        ConfigurationContainerEntry.Username = adminLogon
        ConfigurationContainerEntry.Password = adminPassword
        ConfigurationContainerEntry.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation


        newldapSearchAddres = "LDAP://" + ConfigurationContainerEntry.Properties _
            ("configurationNamingContext").Value()

        dsPathContainerEntry = New dmn.DirectoryEntry(newldapSearchAddres, adminLogon, adminPassword, dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation)

        configurationContainerSearcher = New dmn.DirectorySearcher(dsPathContainerEntry)
        configurationContainerSearcher.Filter = "(&(objectCategory=msExchExchangeServer))"
        configurationContainerSearcher.SearchScope = dmn.SearchScope.Subtree
        ' The collection is held as Object, so it and the loops over it are late bound; it stays
        ' alive until the Finally disposes it after both loops.
        resultSearchConfigurationAllServers = configurationContainerSearcher.FindAll()
        Try

            Dim DNServer As String
            For Each configurationContainerSearchresult In resultSearchConfigurationAllServers
                ' This Try is inside the loop, so a caught exception for one server shows a
                ' message box and the loop goes on to the next server object instead of ending the
                ' search.
                Try
                    If server = configurationContainerSearchresult.GetDirectoryEntry.Properties("cn").Value.ToString() Then
                        DNServer = configurationContainerSearchresult.GetDirectoryEntry.Properties("distinguishedName").Value.ToString()
                        StoresResult = GetMailBoxStores(DNServer)
                        ' A For Each over Nothing would throw, so a server for which
                        ' GetMailBoxStores returns Nothing is skipped.
                        If StoresResult Is Nothing Then Continue For

                        ' The loop variable's type makes each element a SearchResult, so
                        ' GetMailBoxStores has to yield SearchResult items or the loop raises a
                        ' cast error.
                        For Each dsPathMBResultEntry In StoresResult
                            If mailboxobject = dsPathMBResultEntry.GetDirectoryEntry.Properties("cn").Value.ToString() Then
                                DN = dsPathMBResultEntry.GetDirectoryEntry.Properties("distinguishedName").Value.ToString()
                                Return DN
                            End If
                        Next
                    End If
                Catch ex0 As FormatException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Error de formato del acceso al servidor   " & ex0.Message)
                Catch ex1 As AccessViolationException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, No tienes permisos para acceder a los almacenes de buzones del servidor " & ex1.Message)
                Catch ex2 As ArgumentOutOfRangeException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Se ha intentado obtener un dato con un índice fuera de rango " & ex2.Message)
                Catch ex3 As OperationCanceledException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Se está intentando obtener un dato involucrado en una operación cancelada " & ex3.Message)

                Catch ex4 As OperationAbortedException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Se está intentando obtener un dato involucrado en una operación abortada " & ex4.Message)
                Catch ex5 As OutOfMemoryException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, La memoria está totalmente ocupada " & ex5.Message)
                Catch ex6 As FieldAccessException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Error al acceder a al ubicación física del dato " & ex6.Message)
                Catch ex7 As MissingFieldException
                    MsgBox("Error del acceso a los alamcenes de buzones del servidor, Error al acceder a al ubicación física del dato, no existe " & ex7.Message)

                End Try
            Next
        Finally
            ' Disposal runs on both the early Return and the fall-through path, releasing the
            ' results and the searcher before the two entries they were built from.
            resultSearchConfigurationAllServers.Dispose()
            configurationContainerSearcher.Dispose()
            dsPathContainerEntry.Dispose()
            ConfigurationContainerEntry.Dispose()
        End Try
        Return DN
    End Function

    ''' <summary>
    ''' Maps a canonical name such as example.com/Users/Jane to the object's distinguishedName. It
    ''' returns an empty string when no searched object has exactly that canonicalName or when the
    ''' match has no distinguishedName, and Nothing after a caught exception.
    ''' </summary>
    Shared Function GetDNCanonicalN(ByVal Name As String) As String
        Dim DN As String
        ' A DirectoryEntry with no path binds to the default naming context of the current domain,
        ' so the subtree search covers that domain.
        Dim serverEntry As New dmn.DirectoryEntry
        serverEntry.Username = adminLogon
        serverEntry.Password = adminPassword
        serverEntry.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation
        Dim serverSearcher As New dmn.DirectorySearcher(serverEntry)
        ' The directory computes canonicalName and cannot search on it, so the objects named as the
        ' last part of Name are searched and the one whose canonicalName is Name is taken.
        serverSearcher.Filter = "(name=" & EscapeLdapFilterValue(Name.Substring(Name.LastIndexOf("/") + 1)) & ")"
        ' Worked example: for Name example.com/Users/Jane, LastIndexOf finds the last slash and
        ' the filter searches for name Jane; with no slash, LastIndexOf gives -1 and the whole
        ' Name is used. Loading canonicalName makes the computed attribute appear in each result
        ' for the comparison below.
        serverSearcher.PropertiesToLoad.Add("canonicalName")
        serverSearcher.SearchScope = dmn.SearchScope.Subtree

        Dim serverResults As dmn.SearchResultCollection = serverSearcher.FindAll()
        Dim result As dmn.SearchResult = Nothing
        For Each r As dmn.SearchResult In serverResults
            ' The loop does not stop at a hit, so if several results carry the same canonicalName,
            ' the last one wins. The Count test skips results that came back without the
            ' attribute.
            If r.Properties("canonicalName").Count > 0 AndAlso r.Properties("canonicalName")(0).ToString() = Name Then result = r
        Next
        ' This path disposes the collection itself because the Finally below covers only the case
        ' where a match was found.
        If result Is Nothing Then
            serverResults.Dispose()
            Return ""
        End If
        Try

            ' Each GetDirectoryEntry call creates a new entry for the same result path; the
            ' Nothing test keeps ToString from failing when distinguishedName is absent.
            If result.GetDirectoryEntry().Properties("distinguishedName").Value IsNot Nothing Then
                DN = result.GetDirectoryEntry.Properties("distinguishedName").Value.ToString()
            Else
                DN = ""
            End If

        Catch ex0 As FormatException
            MsgBox("Error del acceso al nombre canónico del objeto, Error de formato del acceso al nombre canónico del objeto  " & ex0.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error del acceso al nombre canónico del objeto, No tienes permisos para acceder al nombre canónico del objeto " & ex1.Message)
        Catch ex2 As ArgumentOutOfRangeException
            MsgBox("Error del acceso al nombre canónico del objeto, Se ha intentado obtener un dato con un índice fuera de rango " & ex2.Message)
        Catch ex3 As OperationCanceledException
            MsgBox("Error del acceso al nombre canónico del objeto, Se está intentando obtener un dato involucrado en una operación cancelada " & ex3.Message)
        Catch ex4 As OperationAbortedException
            MsgBox("Error del acceso al nombre canónico del objeto, Se está intentando obtener un dato involucrado en una operación abortada " & ex4.Message)
        Catch ex5 As OutOfMemoryException
            MsgBox("Error del acceso al nombre canónico del objeto, La memoria está totalmente ocupada " & ex5.Message)
        Catch ex6 As FieldAccessException
            MsgBox("Error del acceso al nombre canónico del objeto, Error al acceder a al ubicación física del dato " & ex6.Message)
        Catch ex7 As MissingFieldException
            MsgBox("Error del acceso al nombre canónico del objeto, Error al acceder a al ubicación física del dato, no existe " & ex7.Message)
        Finally
            serverResults.Dispose()
        End Try
        Return DN
    End Function

    ''' <summary>
    ''' Returns the sAMAccountName of the object whose distinguishedName equals ElementDN, searching
    ''' the default domain. The text No hay Datos is returned both when no object matches and when
    ''' the match has no sAMAccountName, so callers test for that string, not for the empty string
    ''' GetDN uses.
    ''' </summary>
    Shared Function GetlogonN(ByVal ElementDN As String) As String
        Dim login As String
        Dim serverEntry As New dmn.DirectoryEntry
        serverEntry.Username = adminLogon
        serverEntry.Password = adminPassword
        serverEntry.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation
        Dim serverSearcher As New dmn.DirectorySearcher(serverEntry)
        serverSearcher.Filter = "(distinguishedName=" & EscapeLdapFilterValue(ElementDN) & ")"
        serverSearcher.SearchScope = dmn.SearchScope.Subtree

        Dim serverResults As dmn.SearchResultCollection = serverSearcher.FindAll()
        Dim result As dmn.SearchResult
        If serverResults.Count = 0 Then
            serverResults.Dispose()
            Return "No hay Datos"
        End If
        Try

            ' Only the first result is read, and a distinguishedName names one object in the
            ' searched tree.
            result = serverResults(0)
            If result.GetDirectoryEntry().Properties("sAMAccountName").Value IsNot Nothing Then
                login = result.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString()
            Else
                login = "No hay Datos"
            End If


        Catch ex0 As FormatException
            MsgBox("Error del acceso al nombre de login del objeto, Error de formato del acceso al nombre de login del objeto  " & ex0.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error del acceso al nombre de login del objeto, No tienes permisos para acceder al nombre de login del objeto " & ex1.Message)
        Catch ex2 As ArgumentOutOfRangeException
            MsgBox("Error del acceso al nombre de login del objeto, Se ha intentado obtener un dato con un índice fuera de rango " & ex2.Message)
        Catch ex3 As OperationCanceledException
            MsgBox("Error del acceso al nombre de login del objeto, Se está intentando obtener un dato involucrado en una operación cancelada " & ex3.Message)
        Catch ex4 As OperationAbortedException
            MsgBox("Error del acceso al nombre de login del objeto, Se está intentando obtener un dato involucrado en una operación abortada " & ex4.Message)
        Catch ex5 As OutOfMemoryException
            MsgBox("Error del acceso al nombre de login del objeto, La memoria está totalmente ocupada " & ex5.Message)
        Catch ex6 As FieldAccessException
            MsgBox("Error del acceso al nombre de login del objeto, Error al acceder a al ubicación física del dato " & ex6.Message)
        Catch ex7 As MissingFieldException
            MsgBox("Error al acceder a al ubicación física del dato, no existe " & ex7.Message)
        Finally
            serverResults.Dispose()
        End Try
        ' After a caught exception, login was never assigned and Nothing is returned once the
        ' message box closes.
        Return login
    End Function


    ''' <summary>
    ''' Does the opposite of GetlogonN. It finds the object whose sAMAccountName equals ElementLog
    ''' and returns its distinguishedName, or an empty string when nothing matches or the attribute
    ''' is missing; after a caught exception it returns Nothing.
    ''' </summary>
    Shared Function GetDN(ByVal ElementLog As String) As String
        Dim DN As String
        Dim serverEntry As New dmn.DirectoryEntry
        serverEntry.Username = adminLogon
        serverEntry.Password = adminPassword
        serverEntry.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation
        Dim serverSearcher As New dmn.DirectorySearcher(serverEntry)
        serverSearcher.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(ElementLog) & ")"
        serverSearcher.SearchScope = dmn.SearchScope.Subtree

        Dim serverResults As dmn.SearchResultCollection = serverSearcher.FindAll()
        Dim result As dmn.SearchResult
        If serverResults.Count = 0 Then
            serverResults.Dispose()
            Return ""
        End If
        Try

            ' Only the first result is used; any further objects matching the logon name are
            ' ignored.
            result = serverResults(0)

            If result.GetDirectoryEntry().Properties("distinguishedName").Value IsNot Nothing Then
                DN = result.GetDirectoryEntry.Properties("distinguishedName").Value.ToString()
            Else
                DN = ""
            End If


        Catch ex0 As FormatException
            MsgBox("Error del acceso a la dirección del objeto, Error de formato del acceso a la dirección del objeto  " & ex0.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error del acceso a la dirección del objeto, No tienes permisos para acceder a la dirección del objeto " & ex1.Message)
        Catch ex2 As ArgumentOutOfRangeException
            MsgBox("Error del acceso a la dirección del objeto, Se ha intentado obtener un dato con un índice fuera de rango " & ex2.Message)
        Catch ex3 As OperationCanceledException
            MsgBox("Error del acceso a la dirección del objeto, Se está intentando obtener un dato involucrado en una operación cancelada " & ex3.Message)
        Catch ex4 As OperationAbortedException
            MsgBox("Error del acceso a la dirección del objeto, Se está intentando obtener un dato involucrado en una operación abortada " & ex4.Message)
        Catch ex5 As OutOfMemoryException
            MsgBox("Error del acceso a la dirección del objeto, La memoria está totalmente ocupada " & ex5.Message)
        Catch ex6 As FieldAccessException
            MsgBox("Error del acceso a la dirección del objeto, Error al acceder a al ubicación física del dato " & ex6.Message)
        Catch ex7 As MissingFieldException
            MsgBox("Error del acceso a la dirección del objeto, Error al acceder a al ubicación física del dato, no existe " & ex7.Message)
        Finally
            serverResults.Dispose()
        End Try
        Return DN
    End Function
    Shared Function GetName(ByVal ElementDN As String) As String
        Dim nameobj As String
        Dim objent As New dmn.DirectoryEntry("LDAP://" & ldapServerName & "/" & ElementDN, adminLogon, adminPassword, dmn.AuthenticationTypes.Secure)
        objent.Username = adminLogon
        objent.Password = adminPassword
        ' This assignment adds Delegation to the Secure type passed to the constructor, so the bind
        ' uses both.
        objent.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation

        Try
            ' The bind happens on this first property read, so a bad path or refused credentials
            ' fail here with a directory exception that none of these Catch clauses lists. If Name
            ' has no value, Value is Nothing and ToString raises NullReferenceException, which
            ' also reaches the caller.
            nameobj = objent.Properties("Name").Value.ToString

        Catch ex0 As FormatException
            MsgBox("Error del acceso alnombre del objeto, Error de formato del acceso al nombre del objeto  " & ex0.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error del acceso alnombre del objeto, No tienes permisos para acceder al nombre del objeto " & ex1.Message)
        Catch ex2 As ArgumentOutOfRangeException
            MsgBox("Error del acceso alnombre del objeto, Se ha intentado obtener un dato con un índice fuera de rango " & ex2.Message)
        Catch ex3 As OperationCanceledException
            MsgBox("Error del acceso alnombre del objeto, Se está intentando obtener un dato involucrado en una operación cancelada " & ex3.Message)
        Catch ex4 As OperationAbortedException
            MsgBox("Error del acceso alnombre del objeto, Se está intentando obtener un dato involucrado en una operación abortada " & ex4.Message)
        Catch ex5 As OutOfMemoryException
            MsgBox("Error del acceso alnombre del objeto, La memoria está totalmente ocupada " & ex5.Message)
        Catch ex6 As FieldAccessException
            MsgBox("Error del acceso alnombre del objeto, Error al acceder a al ubicación física del dato " & ex6.Message)
        Catch ex7 As MissingFieldException
            MsgBox("Error del acceso alnombre del objeto, Error al acceder a al ubicación física del dato, no existe " & ex7.Message)
        End Try
        Return nameobj

    End Function
    ''' <summary>
    ''' Moves the account whose sAMAccountName equals Name into the container newOU, given as a
    ''' distinguishedName reached through ldapServerName, and keeps the object's relative name.
    ''' Worked example: Name jdoe and newOU OU=Sales,DC=example,DC=com place jdoe's object directly
    ''' under that OU. The Sub returns no status, and a missing account is reported only on the
    ''' console.
    ''' </summary>
    Shared Sub MoveTo(ByVal Name As String, ByVal newOU As String)
        Dim searchRoot As New dmn.DirectoryEntry
        searchRoot.Username = adminLogon
        searchRoot.Password = adminPassword
        searchRoot.AuthenticationType = dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation
        ' DirectorySearcher's default scope is Subtree, so the whole domain under the pathless
        ' searchRoot is searched. The single-term AND filter matches the same objects as a plain
        ' equality filter.
        Dim Searcher As New dmn.DirectorySearcher
        Searcher.SearchRoot = searchRoot
        Searcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"

        Dim Results As dmn.SearchResultCollection = Searcher.FindAll()
        If (Results.Count = 0) Then
            Console.WriteLine("usuario no existe")
            Results.Dispose()
        Else

            ' The source entry is opened from the result's Path with the admin credentials and
            ' Secure plus Delegation, and the move is performed through it.
            Dim entrada As New dmn.DirectoryEntry(Results(0).Path, adminLogon, adminPassword, dmn.AuthenticationTypes.Secure Or dmn.AuthenticationTypes.Delegation)

            Try
                ' The destination entry is opened with Secure only. Directory exceptions outside
                ' the three listed types, such as those raised when newOU cannot be bound, pass to
                ' the caller, and the Finally still disposes the search results.
                entrada.MoveTo(New dmn.DirectoryEntry("LDAP://" & ldapServerName & "/" & newOU, adminLogon, adminPassword, dmn.AuthenticationTypes.Secure))
            Catch ex As AccessViolationException
                MsgBox("Error al mover un objeto del directorio activo, no tiene permisos para mover el objeto " & ex.Message)
            Catch ex2 As FormatException
                MsgBox("Error al mover un objeto del directorio activo, el formato de la dirección a la que moverlo no es válido " & ex2.Message)
            Catch ex3 As ArgumentNullException
                MsgBox("Error al mover un objeto del directorio activo, el formato de la dirección a la que moverlo no puede ser nulo " & ex3.Message)
            Finally
                Results.Dispose()
            End Try

        End If
    End Sub


End Class
