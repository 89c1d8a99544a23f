' Edits Active Directory attributes that control who may send to a group, who may send on a user's
' behalf, and where a user's mail is forwarded: authOrig and unauthOrig on groups, and
' publicDelegates and altRecipient on person objects. Every routine follows the same sequence:
' build a DirectorySearcher, find one object, take its DirectoryEntry, then set the admin
' credentials from Settings with Secure or Delegation authentication. Most routines then copy a
' multi-valued attribute into a List, rebuild it, and write the whole array back before
' CommitChanges. The group routines find the group by sAMAccountName with a subtree search, while
' the delegate and forwarding routines bind straight to an LDAP path built from the given DN.
' Failures are shown with MsgBox inside each routine instead of being passed to the caller.
Imports System.DirectoryServices

Partial Public Class MailClass

#Region "Usuarios autorizados y no autorizados"


#Region "GRUPO DE USUARIOS - PERMISOS DE ENVÍO EN NOMBRE DE"

    ''' <summary>
    ''' Removes from the group's authOrig list every value that contains the text
    ''' UserClass.GetUserDN returns for userDN2; userDN is matched against the group's
    ''' sAMAccountName. The test is a case-sensitive substring match, so if that text were "CN=Ana",
    ''' a value "CN=Ana Ruiz,OU=Ventas,..." would also be dropped. The survivors are written back;
    ''' if nothing matched, the same list is written back unchanged.
    ''' </summary>
    Public Shared Sub RemoveOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String)


        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing

        Try
            ' A DirectoryEntry built without a path is the search root, and Subtree scope extends
            ' the search to everything below it.
            connection = New DirectoryEntry()

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Subtree

            ' The name is escaped before it is put into the filter, so characters such as * or (
            ' in it are matched literally and cannot change the filter's structure.
            ADsearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(userDN) & "))"
            ADsearcher.PropertiesToLoad.Add("authOrig")
            sResult = ADsearcher.FindOne()

            ' FindOne returns Nothing when no group has that name; GetDirectoryEntry then throws
            ' and control jumps to the outer Catch before anything is written.
            ADEntry = sResult.GetDirectoryEntry()
            ' Credentials are set before the first Properties access, which is when the entry
            ' binds, so both the read and the commit run as the admin account from Settings.
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            Dim newAuthList As New List(Of String)
            For Each user As String In ADEntry.Properties("authOrig")
                If Not user.Contains(UserClass.GetUserDN(userDN2)) Then
                    newAuthList.Add(user)
                End If
            Next

            ' Assigning an array replaces all values of the multi-valued attribute at once; the
            ' change stays cached in the entry until CommitChanges.
            ADEntry.Properties("authOrig").Value = newAuthList.ToArray()

            ' Only the three exception types below get a specific message; any other failure of
            ' CommitChanges falls through to the outer Catch.
            Try


                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que se pueden recibir mensajes " & eAccess.Message)

            Catch eFormat As System.FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " & eFormat.Message)

            Catch eIndex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " & eIndex.Message)
            End Try



        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ' ADEntry starts as a fresh DirectoryEntry and connection and ADsearcher are created
            ' first in the Try, so these calls have objects to dispose even when the lookup
            ' failed.
            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()
            sResult = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Appends the distinguishedName of the object whose sAMAccountName is userDN2 to the
    ''' unauthOrig list of the group whose sAMAccountName is userDN. Existing values are copied
    ''' first and the new value is added with no check for one already present.
    ''' </summary>
    Public Shared Sub AddOrigUnauthGroup(ByVal userDN As String, ByVal userDN2 As String)
        Dim ADEntry As New DirectoryEntry
        Dim ADEntry2 As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing


        Try
            connection = New DirectoryEntry()

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Subtree

            ADsearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(userDN) & "))"
            ADsearcher.PropertiesToLoad.Add("unauthOrig")
            sResult = ADsearcher.FindOne()


            ADEntry = sResult.GetDirectoryEntry()
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The same searcher is reused for the second lookup. The new filter has no objectClass
            ' term, so any object with that sAMAccountName matches, and PropertiesToLoad still
            ' holds unauthOrig alongside distinguishedName.
            ADsearcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(userDN2) & "))"


            ADsearcher.PropertiesToLoad.Add("distinguishedName")
            sResult = ADsearcher.FindOne()


            ' If userDN2 is not found, sResult is Nothing and this line throws into the outer
            ' Catch before the group entry is changed.
            ADEntry2 = sResult.GetDirectoryEntry()
            ADEntry2.Username = Settings.adminLogon
            ADEntry2.Password = Settings.adminPassword
            ADEntry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim newUnauthList As New List(Of String)
            For Each user As String In ADEntry.Properties("unauthOrig")
                newUnauthList.Add(user)
            Next

            ' The stored value is the directory's own distinguishedName for that object, read
            ' through ADEntry2 rather than built from the caller's string.
            newUnauthList.Add(ADEntry2.Properties("distinguishedName").Value.ToString())

            ADEntry.Properties("unauthOrig").Value = newUnauthList.ToArray()

            Try


                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que no se pueden recibir mensajes " & eAccess.Message)

            Catch eFormat As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " & eFormat.Message)

            Catch eIndex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " & eIndex.Message)
            End Try



        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()
            ADEntry2.Dispose()

            sResult = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as AddOrigUnauthGroup but on authOrig. The group found by
    ''' sAMAccountName userDN gains the distinguishedName of the object found by sAMAccountName
    ''' userDN2, appended after all current values with no duplicate check.
    ''' </summary>
    Public Shared Sub AddOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String)

        Dim ADEntry As New DirectoryEntry
        Dim ADEntry2 As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing


        Try
            connection = New DirectoryEntry()

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Subtree

            ADsearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(userDN) & "))"
            ADsearcher.PropertiesToLoad.Add("authOrig")
            sResult = ADsearcher.FindOne()
            ADEntry = sResult.GetDirectoryEntry()
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Reusing the searcher keeps its subtree scope and root; only the filter changes, and
            ' an object of any class with that sAMAccountName qualifies.
            ADsearcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(userDN2) & "))"

            ADsearcher.PropertiesToLoad.Add("distinguishedName")
            sResult = ADsearcher.FindOne()
            ADEntry2 = sResult.GetDirectoryEntry()

            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim newAuthList As New List(Of String)
            For Each user As String In ADEntry.Properties("authOrig")
                newAuthList.Add(user)
            Next

            newAuthList.Add(ADEntry2.Properties("distinguishedName").Value.ToString())

            ADEntry.Properties("authOrig").Value = newAuthList.ToArray()

            Try


                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que se pueden recibir mensajes " & eAccess.Message)

            Catch eFormat As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " & eFormat.Message)

            Catch eIndex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " & eIndex.Message)
            End Try


        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()
            ADEntry2.Dispose()

            sResult = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any unauthOrig value of the group whose sAMAccountName is userDN contains,
    ''' ignoring case, the text UserClass.GetUserDN gives for userDN2. A missing group returns False
    ''' at once, and the Return inside Try still runs the Finally block. After an exception the
    ''' result stays False unless a match was already recorded.
    ''' </summary>
    Public Shared Function IsInOrigUnauthGroup(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing
        Dim result As Boolean = False

        Try
            connection = New DirectoryEntry()

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Subtree

            ADsearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(userDN) & "))"
            ADsearcher.PropertiesToLoad.Add("unauthOrig")
            sResult = ADsearcher.FindOne()

            If sResult Is Nothing Then
                Return False
            Else
                ADEntry = sResult.GetDirectoryEntry()
                ADEntry.Username = Settings.adminLogon
                ADEntry.Password = Settings.adminPassword
                ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


                ADEntry = sResult.GetDirectoryEntry()


                ' The loop does not stop at the first hit, but result only ever moves from False
                ' to True, so the outcome is the same. For example, "CN=Ana,OU=Ventas,DC=x" and
                ' "cn=ana,ou=ventas,dc=x" both become upper case and match.
                For Each user As String In ADEntry.Properties("unauthOrig")

                    If (UCase(user).Contains(UCase(UserClass.GetUserDN(userDN2)))) Then

                        result = True
                    End If
                Next

            End If

        Catch ex As Exception
            MsgBox("Error al cambiar el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()

            sResult = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Mirrors IsInOrigUnauthGroup on authOrig: it returns False when the group is absent, and True
    ''' when any value contains the upper-cased GetUserDN text for userDN2.
    ''' </summary>
    Public Shared Function IsInOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing
        Dim result As Boolean = False

        Try
            connection = New DirectoryEntry()

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Subtree


            ADsearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(userDN) & "))"
            ADsearcher.PropertiesToLoad.Add("authOrig")
            sResult = ADsearcher.FindOne()

            If sResult Is Nothing Then
                Return False
            Else
                ADEntry = sResult.GetDirectoryEntry()
                ADEntry.Username = Settings.adminLogon
                ADEntry.Password = Settings.adminPassword
                ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ADEntry = sResult.GetDirectoryEntry()


                ' With no authOrig values the loop body never runs and the result stays False.
                For Each user As String In ADEntry.Properties("authOrig")

                    If (UCase(user).Contains(UCase(UserClass.GetUserDN(userDN2)))) Then

                        result = True
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()

            sResult = Nothing
        End Try
        Return result
    End Function

#End Region


#Region "GRUPO DE USUARIOS - PERMISOS 'ENVIAR COMO'"


    ''' <summary>
    ''' Adds userDN2 to the publicDelegates of the person object whose distinguished name is userDN,
    ''' unless an equal string is already there. Here userDN is a real DN used to bind directly, and
    ''' userDN2 is stored exactly as passed with no lookup. The Add*Group methods, by contrast,
    ''' resolve a sAMAccountName to its distinguishedName.
    ''' </summary>
    Public Shared Sub GrantSendAs(ByVal userDN As String, ByVal userDN2 As String)
        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing

        Try

            connection = New DirectoryEntry("LDAP://" & userDN)

            ADsearcher = New DirectorySearcher(connection)

            ' Base scope with the person filter returns either the bound object itself or nothing.
            ' A DN that points to a non-person object gives Nothing, and GetDirectoryEntry then
            ' throws into the outer Catch.
            ADsearcher.SearchScope = DirectoryServices.SearchScope.Base
            ADsearcher.Filter = "(objectCategory=person)"
            ADsearcher.PropertiesToLoad.Add("publicDelegates")
            sResult = ADsearcher.FindOne()

            ADEntry = sResult.GetDirectoryEntry()
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim userExists As Boolean = False
            Dim newDelegates As New List(Of String)
            For Each user As String In ADEntry.Properties("publicDelegates")
                newDelegates.Add(user)
                ' Every existing value is kept and userDN2 is appended only if no value equals it.
                ' For example, delegates [A, B] with userDN2 = B leave [A, B], and that same list
                ' is written back.
                If user = userDN2 Then
                    userExists = True
                End If
            Next

            If Not userExists Then
                newDelegates.Add(userDN2)
            End If

            ADEntry.Properties("publicDelegates").Value = newDelegates.ToArray()

            Try


                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No se tiene permiso para añadir el usuario con permisos de enviar como él (suplantándole) " & eAccess.ToString())

            Catch eArg As System.ArgumentNullException
                MsgBox("El usuario que se quiere añadir con permisos de enviar como él (suplantándole) no puede ser nulo " & eArg.ToString())

            Catch eFormat As System.FormatException
                MsgBox("El usuario que se quiere añadir con permisos de enviar como él (suplantándole) no tiene un formato válido " & eFormat.ToString())

            End Try


        Catch ex As Exception
            MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos): " & ex.ToString())
        Finally

            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()

            sResult = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the publicDelegates of the person at userDN, keeping only the values that match
    ''' none of the names in lNewList. Each list item is turned into a distinguishedName through
    ''' UserClass.GetUserPropertyGN and compared case-insensitively with the current value.
    ''' </summary>
    Public Shared Sub DenySendAs(ByVal userDN As String, ByVal lNewList As List(Of String))
        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing

        Try

            connection = New DirectoryEntry("LDAP://" & userDN)

            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Base
            ADsearcher.Filter = "(objectCategory=person)"
            ADsearcher.PropertiesToLoad.Add("publicDelegates")
            sResult = ADsearcher.FindOne()

            ADEntry = sResult.GetDirectoryEntry()
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim userExists As Boolean


            Dim newDelegates As New List(Of String)
            ' userExists is reset to True for each delegate and cleared by any match, so a
            ' delegate survives only if no list item resolves to it. The lookup sits inside the
            ' inner loop and runs once per delegate per item: 3 delegates and 2 names cost 6
            ' GetUserPropertyGN calls. An empty lNewList keeps every delegate.
            For Each user As String In ADEntry.Properties("publicDelegates")
                userExists = True
                For i As Integer = 0 To lNewList.Count - 1

                    Dim userDn3 As String = UserClass.GetUserPropertyGN(lNewList(i), "distinguishedName")
                    If UCase(user) = UCase(userDn3) Then
                        userExists = False
                    End If
                Next

                If userExists Then
                    newDelegates.Add(user)
                End If


            Next


            ADEntry.Properties("publicDelegates").Value = vbNull
            ' The surviving values are written as one array that replaces the whole attribute when
            ' CommitChanges runs.
            ADEntry.Properties("publicDelegates").Value = newDelegates.ToArray()

            Try


                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No se tiene permiso para quitar el usuario con permisos de enviar como él (suplantándole) " & eAccess.ToString())

            Catch eArg As System.ArgumentNullException
                MsgBox("El usuario que se quiere quitar con permisos de enviar como él (suplantándole) no puede ser nulo " & eArg.ToString())

            Catch eFormat As System.FormatException
                MsgBox("El usuario que se quiere quitar con permisos de enviar como él (suplantándole) no tiene un formato válido " & eFormat.ToString())

            End Try

        Catch ex As Exception
            MsgBox("Error al eliminar el usuario con permisos de enviar como: " & ex.ToString())
        Finally

            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()

            sResult = Nothing
        End Try
    End Sub


#End Region

#Region "REDIRECCIÓN DE MENSAJES"

    ''' <summary>
    ''' Sets or clears altRecipient on the person object whose distinguished name is userDN. Unlike
    ''' publicDelegates, this is a single value, so nothing is read or merged first.
    ''' </summary>
    Public Shared Sub SetForwardingAddress(ByVal userDN As String, ByVal userDN2 As String)
        Dim ADEntry As New DirectoryEntry
        Dim ADsearcher As DirectorySearcher = Nothing
        Dim connection As DirectoryEntry = Nothing
        Dim sResult As SearchResult = Nothing

        Try


            connection = New DirectoryEntry("LDAP://" & userDN)


            ADsearcher = New DirectorySearcher(connection)

            ADsearcher.SearchScope = DirectoryServices.SearchScope.Base

            ADsearcher.Filter = "(objectCategory=person)"

            ADsearcher.PropertiesToLoad.Add("altRecipient")
            sResult = ADsearcher.FindOne()

            ADEntry = sResult.GetDirectoryEntry()
            ADEntry.Username = Settings.adminLogon
            ADEntry.Password = Settings.adminPassword
            ADEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            ' Assigning Nothing to Value removes the attribute's value, which clears forwarding.
            ' VB's = treats Nothing as equal to "", so a Nothing userDN2 takes this branch too;
            ' any other string is stored as given.
            If userDN2 = "" Then
                ADEntry.Properties("altRecipient").Value = Nothing
            Else
                ADEntry.Properties("altRecipient").Value = userDN2
            End If

            Try
                ADEntry.CommitChanges()

            Catch eAccess As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para modificar la redireccion de mensajes " & eAccess.Message)

            Catch eFormat As System.FormatException
                MsgBox("El formato de la nueva dirección a establecer para la redirección de mensajes, no es válida " & eFormat.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al modificar redireccion de mensajes : " & ex.ToString())
        Finally

            ADEntry.Dispose()
            connection.Dispose()
            ADsearcher.Dispose()

            sResult = Nothing
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Escapes the characters that carry meaning in an LDAP search filter as a backslash plus two
    ''' hex digits. The backslash is replaced first so the backslashes added by later replacements
    ''' are not escaped again; for example, a*(b) becomes a\2a\28b\29. Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

#End Region

End Class
