' Writes per-user mailbox limit attributes in the directory and reads which accounts hold rights
' on a user's mailbox or directory object. Each of the five Set methods follows the same path:
' bind to the object by distinguished name, confirm with a base-scope search that it is a person,
' take an entry from the result, attach the admin credentials from Settings, assign one attribute
' and commit. Errors raised inside their Try blocks are shown in message boxes rather than
' returned. The two Get methods locate an account by sAMAccountName, load it as a late-bound ADSI
' object, walk the discretionary ACL of a security descriptor and return the distinct trustee
' names, keeping only the part after the first backslash. The methods share no state beyond the
' Settings credentials, so they can be called in any order.
Imports System.Data.Odbc
Imports System.DirectoryServices
Imports System.Object

Partial Public Class MailClass

    ' Use mDBUseDefaults claimed properties to reflect storage limits
    ' Use the recipient policies to assign and modify email limites
    ' http://technet.microsoft.com/en-us/library/bb123847(EXCHG.65).aspx
    ' http://technet.microsoft.com/en-us/library/bb201704(v=EXCHG.10).aspx
    'Esta función se utiliza para Establecer el número límite de receptores de los mensajes

    Public Shared Sub SetReceptientLimits(ByVal userDN As String, ByVal size As Integer)
        ' Starts as a fresh entry so the Finally block has an object to dispose even when the
        ' search fails before it is replaced.
        Dim userEntry As New DirectoryEntry
        Dim dEntry As DirectoryEntry = Nothing
        Dim search As DirectorySearcher = Nothing
        Dim sr As SearchResult = Nothing
        Try

            dEntry = New DirectoryEntry("LDAP://" + userDN)
            search = New DirectorySearcher(dEntry)
            ' Base scope tests only the object at userDN itself. If it is not a person, FindOne
            ' returns Nothing, and the call to sr.GetDirectoryEntry then raises an exception that
            ' the outer handler reports.
            search.SearchScope = SearchScope.Base
            search.Filter = "(objectCategory=person)"
            ' PropertiesToLoad only narrows what the search result carries. The write goes through
            ' the entry obtained from GetDirectoryEntry.
            search.PropertiesToLoad.Add("msExchRecipLimit")
            sr = search.FindOne()
            ' Note: the result is read only
            userEntry = sr.GetDirectoryEntry()

            ' Lets use an admin account
            userEntry.Username = Settings.adminLogon
            ' The credentials are set before any property of the entry is touched, so the
            ' attribute change and commit run under the Settings admin account.
            userEntry.Password = Settings.adminPassword
            ' Perform delegation
            userEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Change the value
            If size = -1 Then
                ' Assigning Nothing clears the attribute. A size of -1 therefore removes the
                ' limit, while any other value, including 0 or other negatives, is stored as
                ' given.
                userEntry.Properties("msExchRecipLimit").Value = Nothing
            Else
                ' For example, size 250 stores 250 as the recipient limit.
                userEntry.Properties("msExchRecipLimit").Value = size
            End If

            ' Nothing reaches the directory until CommitChanges. The typed handlers below give
            ' specific messages, and any other exception from the commit, such as a directory COM
            ' error, falls through to the outer handler.
            Try
                userEntry.CommitChanges()
            Catch AVE As UnauthorizedAccessException
                MsgBox("No tiene permiso para establecer el número límite de receptores de los mensajes " & AVE.Message)
            Catch ofe As FormatException
                MsgBox("El valor que se quiere asignar al número límite de receptores de los mensajes no tiene el formato adecuado " & ofe.Message)
            Catch oae As ArithmeticException
                MsgBox("El valor que se quiere asignar al número límite de receptores de los mensajes no es válido " & oae.Message)
            End Try
        Catch ex As Exception
            ' ex.ToString includes the stack trace. The caller gets no signal of failure from
            ' these handlers, so it cannot tell success from a reported error.
            MsgBox("Error al modificar el numero de destinatarios : " & ex.ToString)
        Finally
            'cleanup objects
            userEntry.Dispose()
            dEntry.Dispose()
            search.Dispose()
            ' SearchResult is not disposable, so it is only released by dropping the reference.
            sr = Nothing
        End Try
    End Sub
    'Con esta función se consigue establecer si los límites por defecto del buzón se van a seguir utilizando.
    Public Shared Sub SetUseMDBDefaults(ByVal userDN As String, ByVal useDefaults As Boolean)
        Dim userEntry As New DirectoryEntry
        Dim dEntry As DirectoryEntry = Nothing
        Dim search As DirectorySearcher = Nothing
        Dim sr As SearchResult = Nothing
        Try
            dEntry = New DirectoryEntry("LDAP://" + userDN)
            search = New DirectorySearcher(dEntry)
            search.SearchScope = SearchScope.Base
            search.Filter = "(objectCategory=person)"
            ' Same bind, check and commit sequence as SetReceptientLimits, applied here to
            ' mDBUseDefaults.
            search.PropertiesToLoad.Add("mDBUseDefaults")
            sr = search.FindOne()
            ' Note: the result is read only
            userEntry = sr.GetDirectoryEntry()

            ' Lets use an admin account
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            ' Perform delegation
            userEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Change the value
            userEntry.Properties("mDBUseDefaults").Value = useDefaults
            ' useDefaults is stored directly as a Boolean. There is no value that clears the
            ' attribute, and unlike the recipient-limit setter there is no ArithmeticException
            ' handler, so such an error goes to the outer handler.
            Try
                userEntry.CommitChanges()
            Catch AVE As UnauthorizedAccessException
                MsgBox("Error, no se tienen permisos para establecer los límites por defecto del buzón " & AVE.Message)
            Catch ofe As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer los límites por defecto del buzón " & ofe.Message)

            End Try
        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento por defecto : " & ex.ToString)
        Finally
            'cleanup objects
            userEntry.Dispose()
            dEntry.Dispose()
            search.Dispose()
            sr = Nothing
        End Try
    End Sub
    'Establece el valor de almacenamiento que una vez sobrepasado hace saltr un aviso.
    Public Shared Sub SetWarningLimit(ByVal userDN As String, ByVal warningLimit As Integer)
        Dim userEntry As New DirectoryEntry
        Dim dEntry As DirectoryEntry = Nothing
        Dim search As DirectorySearcher = Nothing
        Dim sr As SearchResult = Nothing
        Try
            dEntry = New DirectoryEntry("LDAP://" + userDN)
            search = New DirectorySearcher(dEntry)
            search.SearchScope = SearchScope.Base
            search.Filter = "(objectCategory=person)"
            ' Same sequence, targeting mDBStorageQuota with the warning threshold.
            search.PropertiesToLoad.Add("mDBStorageQuota")
            sr = search.FindOne()
            ' Note: the result is read only
            userEntry = sr.GetDirectoryEntry()

            ' Lets use an admin account
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            ' Perform delegation
            userEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Change the value
            userEntry.Properties("mDBStorageQuota").Value = warningLimit

            ' warningLimit is written with no range check and no clearing value. 0 or a negative
            ' number reaches the directory unchanged, and any rejection surfaces through the
            ' handlers here.
            Try
                userEntry.CommitChanges()
            Catch AVE As UnauthorizedAccessException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & AVE.Message)
            Catch ofe As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & ofe.Message)

            End Try

        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento que una vez sobrepasado hace saltar un aviso : " & ex.ToString)
        Finally
            'cleanup objects
            userEntry.Dispose()
            dEntry.Dispose()
            search.Dispose()
            sr = Nothing
        End Try
    End Sub
    'Establece el lĩmite de almacenamiento en el envío 
    Public Shared Sub SetDeniedSendLimit(ByVal userDN As String, ByVal deniedSendLimit As Integer)
        Dim userEntry As New DirectoryEntry
        Dim dEntry As DirectoryEntry = Nothing
        Dim search As DirectorySearcher = Nothing
        Dim sr As SearchResult = Nothing
        Try
            dEntry = New DirectoryEntry("LDAP://" + userDN)
            search = New DirectorySearcher(dEntry)
            search.SearchScope = SearchScope.Base
            search.Filter = "(objectCategory=person)"
            ' Same sequence, targeting mDBOverQuotaLimit.
            search.PropertiesToLoad.Add("mDBOverQuotaLimit")
            sr = search.FindOne()
            ' Note: the result is read only
            userEntry = sr.GetDirectoryEntry()

            ' Lets use an admin account
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            ' Perform delegation
            userEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Change the value
            userEntry.Properties("mDBOverQuotaLimit").Value = deniedSendLimit

            ' deniedSendLimit is written as given. The code does not compare it with the warning
            ' or hard limits set by the other methods, so their relative order is left to the
            ' caller.
            Try
                userEntry.CommitChanges()
            Catch AVE As UnauthorizedAccessException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento máximo, en el envío, del buzón " & AVE.Message)
            Catch ofe As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento máximo, en el envío, del buzón " & ofe.Message)

            End Try

        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.ToString)
        Finally
            'cleanup objects
            userEntry.Dispose()
            dEntry.Dispose()
            search.Dispose()
            sr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same bind, verify, write and commit sequence as the other setters, applied to
    ''' mDBOverHardQuotaLimit. The value is written without checks, and there is no value that
    ''' clears the attribute.
    ''' </summary>
    Public Shared Sub SetDeniedSendAndReceiveLimit(ByVal userDN As String, ByVal deniedSendAndReceiveLimit As Integer)
        Dim userEntry As New DirectoryEntry
        Dim dEntry As DirectoryEntry = Nothing
        Dim search As DirectorySearcher = Nothing
        Dim sr As SearchResult = Nothing
        Try
            dEntry = New DirectoryEntry("LDAP://" + userDN)
            search = New DirectorySearcher(dEntry)
            search.SearchScope = SearchScope.Base
            search.Filter = "(objectCategory=person)"
            search.PropertiesToLoad.Add("mDBOverHardQuotaLimit")
            sr = search.FindOne()
            ' Note: the result is read only
            userEntry = sr.GetDirectoryEntry()

            ' Lets use an admin account
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            ' Perform delegation
            userEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Change the value
            userEntry.Properties("mDBOverHardQuotaLimit").Value = deniedSendAndReceiveLimit

            Try
                userEntry.CommitChanges()
            Catch AVE As UnauthorizedAccessException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón " & AVE.Message)
            Catch ofe As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón " & ofe.Message)
            End Try
        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.ToString)
        Finally
            'cleanup objects
            userEntry.Dispose()
            dEntry.Dispose()
            search.Dispose()
            sr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the distinct trustee names from the MailboxRights descriptor of the user account
    ''' found by sAMAccountName. It returns an empty list when the descriptor is not obtained.
    ''' </summary>
    Public Shared Function GetDaclNames(ByVal User As String) As IList(Of String)
        'Esta función se utiliza para Obtener los objetos con permisos sobre el
        'parámetro de entrada

        Dim rootEntry As New DirectoryEntry
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        ' The search runs under the Settings admin account. The root entry is created without a
        ' path.
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Searcher As New System.DirectoryServices.DirectorySearcher(rootEntry)

        ' objectClass=user limits matches to user objects. User passes through
        ' EscapeLdapFilterValue before it is placed in the filter.
        Searcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        Searcher.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim resultados As DirectoryServices.SearchResultCollection = Searcher.FindAll
        Dim Lista As New List(Of String)

        ' Only the first match is used, and an empty result throws here, outside the Catch handlers,
        ' so the caller receives the error. GetObject returns a late-bound ADSI object, which is how
        ' MailboxRights is reached; DirectoryEntry does not expose that property.
        Dim adsObject
        Try
            adsObject = GetObject(resultados.Item(0).Path)
        Finally
            ' GetObject binds from the path string under the current process identity, not the
            ' admin credentials above. The searcher, results and root entry can therefore be
            ' released before adsObject is used.
            resultados.Dispose()
            Searcher.Dispose()
            rootEntry.Dispose()
        End Try
        Dim descriptor
        Try
            ' Only the listed exception types are caught and shown. Any other type, such as a COM
            ' error from the late-bound call, propagates to the caller. After a caught exception,
            ' descriptor stays Nothing.
            descriptor = adsObject.MailboxRights
        Catch ex As FormatException
            MsgBox("Error de formato del dato a obtener los objetos con permisos sobre " & User & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los objetos con permisos sobre, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los objetos con permisos sobre,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los objetos con permisos sobre,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los objetos con permisos sobre, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' Reached with Nothing after a caught exception or when the mailbox has no rights
        ' descriptor, and then the caller receives an empty list.
        If descriptor Is Nothing Then Return Lista

        ' Late-bound access: DiscretionaryAcl is enumerated below, and each item is an ACE
        ' exposing Trustee.
        Dim crSD = descriptor.DiscretionaryAcl
        Dim crSAce As Object = CreateObject("AccessControlEntry")

        For Each crSAce In crSD

            Dim estaIncluido As Boolean = False
            ' Splits the trustee on backslash. "EXAMPLE\mailuser" gives two parts and keeps
            ' "mailuser", while "Everyone" gives one part and keeps it whole. For "A\B\C" only "B"
            ' is used.
            Dim palabras() As String = crSAce.trustee.split("\")

            ' A linear scan of the names collected so far. On the first ACE the list is empty,
            ' Count - 1 is -1, and the loop body does not run.
            For Item = 0 To Lista.Count - 1

                If palabras.Count > 1 Then

                    If palabras(1) = Lista.Item(Item) Then
                        estaIncluido = True
                        Exit For
                    Else
                        ' This Continue For only moves to the next list entry, the same as falling
                        ' through.
                        Continue For
                    End If
                Else
                    If palabras(0) = Lista.Item(Item) Then
                        estaIncluido = True
                        Exit For
                    End If

                End If
            Next

            ' Adds the name only when the scan found no match. ACEs for "EXAMPLE\mailuser",
            ' "EXAMPLE\mailuser" and "Everyone" yield ["mailuser", "Everyone"]. "OTHER\mailuser"
            ' would also count as a duplicate, because the domain part is not compared.
            If estaIncluido = False Then

                If palabras.Count > 1 Then
                    Lista.Add(palabras(1))
                Else
                    Lista.Add(palabras(0))
                End If

            End If

        Next
        ' Names appear in the order of their first occurrence in the ACL.
        Return Lista
    End Function
    ''' <summary>
    ''' Works like GetDaclNames but reads ntSecurityDescriptor instead of MailboxRights. Its filter
    ''' has only sAMAccountName, so a group or computer account with that name can also match, and
    ''' only the first result is used.
    ''' </summary>
    Public Shared Function GetDaclNamesNT(ByVal User As String) As IList(Of String)
        'Esta función se utiliza para Obtener los objetos con permisos sobre el
        'parámetro de entrada

        Dim rootEntry As New DirectoryEntry
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Searcher As New System.DirectoryServices.DirectorySearcher(rootEntry)
        Searcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        Searcher.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim resultados As DirectoryServices.SearchResultCollection = Searcher.FindAll
        Dim Lista As New List(Of String)

        Dim adsObject
        Try
            ' As in GetDaclNames, an empty result throws here and reaches the caller, and the ADSI
            ' object is bound under the process identity.
            adsObject = GetObject(resultados.Item(0).Path)
        Finally
            resultados.Dispose()
            Searcher.Dispose()
            rootEntry.Dispose()
        End Try
        Dim descriptor
        Try
            ' Get reads the attribute through ADSI, which returns a security descriptor object
            ' whose DiscretionaryAcl is walked below.
            descriptor = adsObject.Get("ntSecurityDescriptor")
        Catch ex As FormatException
            MsgBox("Error de formato del dato a obtener los objetos con permisos sobre " & User & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los objetos con permisos sobre, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los objetos con permisos sobre,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los objetos con permisos sobre,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los objetos con permisos sobre, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' An empty list comes back after any of the caught exceptions or an empty descriptor.
        If descriptor Is Nothing Then Return Lista

        Dim crSD = descriptor.DiscretionaryAcl
        Dim crSAce As Object = CreateObject("AccessControlEntry")

        For Each crSAce In crSD

            Dim estaIncluido As Boolean = False
            ' Same trustee splitting as GetDaclNames: the part after the first backslash, or the
            ' whole string when there is none.
            Dim palabras() As String = crSAce.trustee.split("\")

            For Item = 0 To Lista.Count - 1
                If palabras.Count > 1 Then
                    If palabras(1) = Lista.Item(Item) Then
                        estaIncluido = True
                        Exit For
                    Else
                        Continue For
                    End If
                Else
                    If palabras(0) = Lista.Item(Item) Then
                        estaIncluido = True
                        Exit For
                    End If

                End If
            Next

            ' Same de-duplication rule as GetDaclNames: names are compared without their domain
            ' part, and only the first occurrence is kept.
            If estaIncluido = False Then

                If palabras.Count > 1 Then
                    Lista.Add(palabras(1))
                Else
                    Lista.Add(palabras(0))
                End If

            End If

        Next


        ' The result may hold both well-known principals and account names, in ACL order.
        Return Lista
    End Function

End Class
