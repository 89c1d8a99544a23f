' Looks up Exchange mailbox databases for a named server in Active Directory. Every LDAP entry is
' bound with the admin credentials from Settings, using secure, delegated authentication.
' CargarMailBoxes and NumeroMailBoxes both read the configuration naming context from RootDSE and
' search it for Exchange server objects. Each keeps the server whose cn equals the given name and
' passes its distinguished name to GetMailBoxStores, which returns the mailbox-database search
' results under that server; CargarMailBoxes turns them into "container/database" names while
' NumeroMailBoxes only counts them. ServidorCN separately finds a server by cn and returns its
' legacyExchangeDN, and errors of the listed exception types are shown in a message box and
' swallowed, so callers get an empty list, zero or Nothing instead, while other exception types
' propagate.
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Management
Imports System.IO
Imports System.Security.AccessControl
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic

Partial Public Class GenericClass


    ''' <summary>
    ''' Returns the created mailbox databases of the Exchange server whose cn equals server, each
    ''' named as "container/database". The server lookup and the store search share one try block,
    ''' so a caught error there leaves ResultMailBoxStores Nothing and an empty list is returned.
    ''' Each store is then read inside its own try block, so one bad entry shows a message and is
    ''' skipped while the rest are still added.
    ''' </summary>
    Public Shared Function CargarMailBoxes(ByVal server As String) As List(Of String)
        Dim listadoBuzones As New List(Of String)
        Dim ResultMailBoxStores As SearchResultCollection
        ' RootDSE is bound first only to read configurationNamingContext, the partition that holds
        ' the Exchange server and database objects; the search below is rooted there.
        Dim ldapRootDSE As New DirectoryEntry("LDAP://RootDSE")
        ldapRootDSE.Username = Settings.adminLogon
        ldapRootDSE.Password = Settings.adminPassword
        ldapRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim dc As String = "LDAP://" + ldapRootDSE.Properties("configurationNamingContext").Value
        Dim dirEntry As New DirectoryEntry(dc, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)
        Dim mailSearch As New DirectorySearcher(dirEntry)
        ' The filter has no name clause, so every Exchange server in the configuration partition
        ' comes back and the match on cn is made in the loop below.
        mailSearch.Filter = ("(&(objectCategory=msExchExchangeServer))")
        mailSearch.SearchScope = SearchScope.Subtree


        Dim mySearchResultColl = mailSearch.FindAll()

        ' Iterate through each item in the collection and get the
        ' specific property 
        Dim mySearchResult As SearchResult
        Try
            For Each mySearchResult In mySearchResultColl
                ' If several servers match, each match calls GetMailBoxStores again and only the
                ' last collection is kept. A missing cn makes Value Nothing, and ToString then
                ' raises a NullReferenceException, which is not among the caught types and
                ' propagates.
                If server = mySearchResult.GetDirectoryEntry().Properties("cn").Value.ToString Then
                    Dim msu As String = mySearchResult.GetDirectoryEntry().Properties("distinguishedName").Value.ToString
                    ResultMailBoxStores = GetMailBoxStores(msu)

                End If
            Next
        Catch ex As FormatException
            MsgBox("Error del acceso a los almacenes de buzones, Error de formato del nombre de servidor Exchange a obtener  " + ex.Message)
        Catch ex As AccessViolationException
            'Cacheamos la excepcion especial AccessViolationException 
            MsgBox("Error del acceso a los almacenes de buzones, No tienes permisos para acceder a los grupos servidores Exchange " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            'Cacheamos la excepcion especial ArgumentOutOfRangeException
            MsgBox("Error del acceso a los almacenes de buzones, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            'Cacheamos la excepcion especial OperationCanceledException
            MsgBox("Error del acceso a los almacenes de buzones, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As OperationAbortedException
            'Cacheamos la excepcion especial OperationAbortedException
            MsgBox("Error del acceso a los almacenes de buzones, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            'Cacheamos la excepcion especial OutOfMemoryException
            MsgBox("Error del acceso a los almacenes de buzones, La memoria está totalmente ocupada " + ex.Message)
        Catch Fld As FieldAccessException
            'Cachamos la excepcion especial FieldAccessException
            MsgBox("Error del acceso a los almacenes de buzones, Error al acceder a al ubicación física del dato " + Fld.Message)
        Catch mf As MissingFieldException
            'Cachamos la excepcion especial MissingFieldException
            MsgBox("Error del acceso a los almacenes de buzones, Error al acceder a al ubicación física del dato, no existe " + mf.Message)
        End Try
        ' Only the server-search objects are released here; the store collection is a separate
        ' object and is disposed after its entries have been read below.
        mySearchResultColl.Dispose()
        mailSearch.Dispose()
        dirEntry.Dispose()
        ldapRootDSE.Dispose()
        ' Nothing here means either no server matched the name or a caught exception occurred
        ' during the lookup.
        If ResultMailBoxStores Is Nothing Then Return listadoBuzones

        For Each ResultMailBoxStore As SearchResult In ResultMailBoxStores


            Try
                ' The attribute value is converted to Boolean late-bound. A missing attribute
                ' gives Nothing, which converts to False, so only databases flagged as created are
                ' listed.
                If ResultMailBoxStore.GetDirectoryEntry.Properties("msExchDatabaseCreated").Value Then

                    Dim StoresDN As String = ResultMailBoxStore.GetDirectoryEntry().Properties("distinguishedName").Value.ToString


                    ' Splits the distinguished name into RDNs at unescaped commas: the lookbehind
                    ' accepts a comma only when it follows an even number of backslashes, zero
                    ' included. Example: "CN=A\,B,CN=SG1,CN=X" gives "CN=A\,B", "CN=SG1" and
                    ' "CN=X", while in "CN=A\\,CN=SG1" the comma after the escaped backslash still
                    ' splits.
                    Dim ArrayFolders() As String = Regex.Split(StoresDN, "(?<=(?<!\\)(?:\\\\)*),")


                    ' Substring(3) removes an assumed three-character "CN=" prefix, and the
                    ' escapes of the RDN values are taken out. Example:
                    ' "CN=Mailbox Database,CN=First Storage Group,..." gives "First Storage
                    ' Group/Mailbox Database", so the parent container comes first.
                    Dim include As String = Regex.Replace(ArrayFolders(1).Substring(3), "\\(.)", "$1") + "/" + Regex.Replace(ArrayFolders(0).Substring(3), "\\(.)", "$1")

                    ' Names are added in the order the directory returned the stores, with no
                    ' removal of duplicates.
                    listadoBuzones.Add(include)
                End If

            Catch ex As FormatException
                ' A caught error here affects only the current store; after the message the loop
                ' moves on to the next result.
                MsgBox("Error del acceso a los buzones, Error de formato del nombre de Buzón a obtener  " + ex.Message)
            Catch ex As AccessViolationException
                'Cacheamos la excepcion especial AccessViolationException 
                MsgBox("Error del acceso a los buzones, No tienes permisos para acceder a los Buzones " + ex.Message)
            Catch ex As ArgumentOutOfRangeException
                'Cacheamos la excepcion especial ArgumentOutOfRangeException
                MsgBox("Error del acceso a los buzones, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
            Catch ex As OperationCanceledException
                'Cacheamos la excepcion especial OperationCanceledException
                MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As OperationAbortedException
                'Cacheamos la excepcion especial OperationAbortedException
                MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                'Cacheamos la excepcion especial OutOfMemoryException
                MsgBox("Error del acceso a los buzones, La memoria está totalmente ocupada " + ex.Message)
            Catch Fld As FieldAccessException
                'Cachamos la excepcion especial FieldAccessException
                MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato " + Fld.Message)
            Catch mf As MissingFieldException
                'Cachamos la excepcion especial MissingFieldException
                MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato, no existe " + mf.Message)
            End Try
        Next
        ' Reached only when a store collection exists; this method owns the collection
        ' GetMailBoxStores returned and releases it once the names are built.
        ResultMailBoxStores.Dispose()
        Return listadoBuzones
    End Function

    ''' <summary>
    ''' Counts the mailbox databases under the server whose cn equals server, using the same lookup
    ''' as CargarMailBoxes. Unlike that method it counts every msExchPrivateMDB result, including
    ''' ones whose msExchDatabaseCreated flag is not set, so the count can exceed the length of the
    ''' list CargarMailBoxes returns.
    ''' </summary>
    Public Shared Function NumeroMailBoxes(ByVal server As String) As Integer
        Dim listadoBuzones As New List(Of String)
        Dim ResultMailBoxStores As SearchResultCollection
        Dim ldapRootDSE As New DirectoryEntry("LDAP://RootDSE")
        ldapRootDSE.Username = Settings.adminLogon
        ldapRootDSE.Password = Settings.adminPassword
        ldapRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim dc As String = "LDAP://" + ldapRootDSE.Properties("configurationNamingContext").Value
        Dim dirEntry As New DirectoryEntry(dc, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)
        Dim mailSearch As New DirectorySearcher(dirEntry)
        mailSearch.Filter = ("(&(objectCategory=msExchExchangeServer))")
        mailSearch.SearchScope = SearchScope.Subtree


        Dim mySearchResultColl = mailSearch.FindAll()

        ' Iterate through each item in the collection and get the
        ' specific property 
        Dim mySearchResult As SearchResult
        Try
            For Each mySearchResult In mySearchResultColl
                ' As in CargarMailBoxes, a later matching server replaces the collection found for
                ' an earlier one.
                If server = mySearchResult.GetDirectoryEntry().Properties("cn").Value.ToString Then
                    Dim msu As String = mySearchResult.GetDirectoryEntry().Properties("distinguishedName").Value.ToString
                    ResultMailBoxStores = GetMailBoxStores(msu)

                End If
            Next
        Catch ex As FormatException
            MsgBox("Error del acceso a los buzones, Error de formato del nombre servidor Exchange a obtener  " + ex.Message)
        Catch ex As AccessViolationException
            'Cacheamos la excepcion especial AccessViolationException 
            MsgBox("Error del acceso a los buzones, No tienes permisos para acceder a los servidores Exchange " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            'Cacheamos la excepcion especial ArgumentOutOfRangeException
            MsgBox("Error del acceso a los buzones, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            'Cacheamos la excepcion especial OperationCanceledException
            MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As OperationAbortedException
            'Cacheamos la excepcion especial OperationAbortedException
            MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            'Cacheamos la excepcion especial OutOfMemoryException
            MsgBox("Error del acceso a los buzones, La memoria está totalmente ocupada " + ex.Message)
        Catch Fld As FieldAccessException
            'Cachamos la excepcion especial FieldAccessException
            MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato " + Fld.Message)
        Catch mf As MissingFieldException
            'Cachamos la excepcion especial MissingFieldException
            MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato, no existe " + mf.Message)
        End Try

        mySearchResultColl.Dispose()
        mailSearch.Dispose()
        dirEntry.Dispose()
        ldapRootDSE.Dispose()
        ' Zero covers both cases: no matching server, or a caught error during the lookup.
        If ResultMailBoxStores Is Nothing Then Return 0
        ' Count is read before Dispose, because the collection is released on the next line.
        Dim numeroStores As Integer = ResultMailBoxStores.Count
        ResultMailBoxStores.Dispose()
        Return numeroStores
    End Function

    ''' <summary>
    ''' Finds the Exchange server whose cn equals Name and returns its legacyExchangeDN attribute.
    ''' If a caught exception occurs before msg is assigned, the method returns Nothing, so callers
    ''' need to check for it.
    ''' </summary>
    Public Shared Function ServidorCN(ByVal Name As String) As String
        Dim listadoBuzones As New List(Of String)

        Dim ldapRootDSE As New DirectoryEntry("LDAP://RootDSE")
        ldapRootDSE.Username = Settings.adminLogon
        ldapRootDSE.Password = Settings.adminPassword
        ldapRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim dc As String = "LDAP://" + ldapRootDSE.Properties("configurationNamingContext").Value
        Dim dirEntry As New DirectoryEntry(dc, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)
        Dim mailSearch As New DirectorySearcher(dirEntry)
        ' Escapes the characters that are special in LDAP search filters into their \hh form so
        ' Name is matched literally. The backslash must be replaced first; if it came later, it
        ' would re-escape the backslashes the other replacements insert, so "(" would end up as
        ' "\5c28" instead of "\28".
        Dim nombreFiltro As String = Name.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
        ' Example: Name "EX01" gives the filter "(&(objectCategory=msExchExchangeServer)
        ' (cn=EX01))".
        mailSearch.Filter = ("(&(objectCategory=msExchExchangeServer)" + " (" & "cn" & "=" & nombreFiltro & ")" + ")")
        mailSearch.SearchScope = SearchScope.Subtree


        Dim mySearchResultColl As SearchResultCollection = mailSearch.FindAll()
        Dim msg As String

        Try
            ' Only the first result is used, and its path is bound again as a new entry with the
            ' admin credentials. When the search found no server, indexing the empty collection
            ' throws ArgumentOutOfRangeException, which is caught below and leaves msg Nothing.
            Dim Server As DirectoryEntry = New DirectoryEntry(mySearchResultColl(0).Path)
            Server.Username = Settings.adminLogon
            Server.Password = Settings.adminPassword
            Server.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The value is assigned to the String late-bound; if the attribute is absent, msg is
            ' Nothing.
            msg = Server.Properties("legacyExchangeDN").Value
        Catch ex As FormatException

            MsgBox("Error del acceso al servidor, Error de formato del atributo legacyExchangeDN del servidor   " + ex.Message)
        Catch ex As AccessViolationException
            'Cacheamos la excepcion especial AccessViolationException 
            MsgBox("Error del acceso al servidor, No tienes permisos para acceder al atributo legacyExchangeDN del servidor  " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            'Cacheamos la excepcion especial ArgumentOutOfRangeException
            MsgBox("Error del acceso al servidor, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            'Cacheamos la excepcion especial OperationCanceledException
            MsgBox("Error del acceso al servidor, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As OperationAbortedException
            'Cacheamos la excepcion especial OperationAbortedException
            MsgBox("Error del acceso al servidor, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            'Cacheamos la excepcion especial OutOfMemoryException
            MsgBox("Error del acceso al servidor, La memoria está totalmente ocupada " + ex.Message)
        Catch Fld As FieldAccessException
            'Cachamos la excepcion especial FieldAccessException
            MsgBox("Error del acceso al servidor, Error al acceder a al ubicación física del dato " + Fld.Message)
        Catch mf As MissingFieldException
            'Cachamos la excepcion especial MissingFieldException
            MsgBox("Error del acceso al servidor, Error al acceder a al ubicación física del dato, no existe " + mf.Message)
        End Try

        mySearchResultColl.Dispose()
        mailSearch.Dispose()
        dirEntry.Dispose()
        ldapRootDSE.Dispose()
        Return msg
    End Function

    ''' <summary>
    ''' Searches beneath the given Exchange server DN for every private mailbox database object
    ''' (msExchPrivateMDB) and returns the raw result collection. The parameter has no declared
    ''' type, so it is an Object and is joined into the LDAP path late-bound. The caller owns the
    ''' returned collection and must dispose it, as both callers do.
    ''' </summary>
    Public Shared Function GetMailBoxStores(ByVal ExchangeServerDN) As SearchResultCollection
        Dim mailboxStores As SearchResultCollection
        Dim ldap2 As String = "LDAP://" + ExchangeServerDN
        Dim serversContainer As New DirectoryEntry(ldap2)
        serversContainer.Username = Settings.adminLogon
        serversContainer.Password = Settings.adminPassword
        serversContainer.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Try
            Dim mailSearch2 As New DirectorySearcher(serversContainer)
            ' Subtree scope reaches databases nested in containers below the server object, such
            ' as the container that CargarMailBoxes reads as each store's parent.
            mailSearch2.Filter = ("(&(objectCategory=msExchPrivateMDB))")
            mailSearch2.SearchScope = SearchScope.Subtree

            Dim res = mailSearch2.FindAll()
            mailboxStores = res
        Catch ex As FormatException

            MsgBox("Error del acceso a los buzones del servidor, Error de formato del acceso al servidor   " + ex.Message)
        Catch ex As AccessViolationException
            'Cacheamos la excepcion especial AccessViolationException 
            MsgBox("Error del acceso a los buzones del servidor, No tienes permisos para acceder a los buzones del servidor " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            'Cacheamos la excepcion especial ArgumentOutOfRangeException
            MsgBox("Error del acceso a los buzones del servidor, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)
        Catch ex As OperationCanceledException
            'Cacheamos la excepcion especial OperationCanceledException
            MsgBox("Error del acceso a los buzones del servidor, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As OperationAbortedException
            'Cacheamos la excepcion especial OperationAbortedException
            MsgBox("Error del acceso a los buzones del servidor, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As OutOfMemoryException
            'Cacheamos la excepcion especial OutOfMemoryException
            MsgBox("Error del acceso a los buzones del servidor, La memoria está totalmente ocupada " + ex.Message)
        Catch Fld As FieldAccessException
            'Cachamos la excepcion especial FieldAccessException
            MsgBox("Error del acceso a los buzones del servidor, Error al acceder a al ubicación física del dato " + Fld.Message)
        Catch mf As MissingFieldException
            'Cachamos la excepcion especial MissingFieldException
            MsgBox("Error del acceso a los buzones del servidor, Error al acceder a al ubicación física del dato, no existe " + mf.Message)
        End Try

        ' Nothing is returned when one of the caught exceptions occurred before the search results
        ' were assigned.
        Return mailboxStores
    End Function
End Class
