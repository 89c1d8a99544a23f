' Reads and edits two multi-valued Active Directory attributes on a user or group found by
' sAMAccountName: authOrig, the list of objects accepted as senders, and unauthOrig, the list of
' objects rejected. Every method follows the same pattern. A DirectorySearcher over the default
' domain finds one object, and GetDirectoryEntry opens it under the admin account from Settings.
' The attribute values are then copied into a List(Of String), filtered, extended or swapped, and
' written back as a whole array before CommitChanges. Membership tests and removals compare each
' stored value with the text UserClass.GetUserDN returns for the second name. Errors are never
' passed to the caller; each method shows them in a message box and returns.
Imports System.DirectoryServices
Partial Public Class MailClass
    ''' <summary>
    ''' Indica si el usuario indicado en la entrada puede enviar correos desde el buzón indicado
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto al que se da el permiso</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Function IsInOrigAuth(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        'Devuelve Verdadero si pertenece a la lista de los que pueden enviar
        Dim entry As New DirectoryEntry()
        ' Returns True when any authOrig value of the user contains the text UserClass.GetUserDN
        ' returns for userDN2. The loop does not stop at the first hit. The match is a
        ' case-sensitive substring test, so a stored value "CN=Ana,OU=Ventas,DC=x" matches a
        ' returned text "CN=Ana,OU=Ventas", but "cn=ana,ou=ventas,dc=x" does not.
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        ' Set before the Try, so a failure in the search or in the loop returns whatever value was
        ' assigned by then, normally False.
        IsInOrigAuth = False
        Try
            ' A DirectoryEntry built without a path binds to the default naming context of the
            ' current domain, so the subtree search below covers the whole domain.
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            ' userDN is used as the sAMAccountName value of the filter, so callers pass an account
            ' name. The objectClass=user clause limits matches to user objects.
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            ' Only authOrig is requested, so the search result carries just that attribute besides
            ' the path.
            search.PropertiesToLoad.Add("authOrig")
            ' FindOne returns the first match only; if several objects share the name, the others
            ' are ignored.
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            If result Is Nothing Then
                IsInOrigAuth = False
            Else
                entry = result.GetDirectoryEntry()
                ' Properties returns every stored value of the attribute. When the attribute is
                ' unset the collection is empty, the loop does nothing and the result stays False.
                For Each objectAttribute As String In entry.Properties("authOrig")
                    If objectAttribute.Contains(UserClass.GetUserDN(userDN2)) Then
                        IsInOrigAuth = True
                    End If
                Next
            End If
        Catch ex As Exception
            ' Shows the full exception text, stack trace included, instead of passing the error to
            ' the caller.
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)
        Finally
            ' The Finally block runs after success, after the Catch and after any early exit,
            ' releasing the entry, the search root and the searcher.
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Elimina el permiso de envio a dicho usuario
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto al que se quita el permiso</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Sub RemoveOrigAuth(ByVal userDN As String, ByVal userDN2 As String)
        ' Rebuilds authOrig without any value that contains the text GetUserDN returns for
        ' userDN2, comparing case-sensitively, then commits. Example: values {"CN=A,OU=X",
        ' "CN=B,OU=X"} with returned text "CN=B,OU=X" leave {"CN=A,OU=X"}. When nothing matches,
        ' the same values are written back unchanged.
        Dim entry As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y eliminar el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            search.PropertiesToLoad.Add("authOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            ' Credentials and binding flags are set before the first property access, because a
            ' DirectoryEntry binds lazily. The reads below and CommitChanges then run under the
            ' admin account.
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim miembros As New List(Of String)
            ' Values are kept in their stored order; only the matching ones are skipped.
            For Each objectAttribute As String In entry.Properties("authOrig")
                If Not objectAttribute.Contains(UserClass.GetUserDN(userDN2)) Then
                    miembros.Add(objectAttribute)
                End If
            Next
            ' Assigning an array to Value replaces all values of the attribute at once. The change
            ' stays in the entry's local cache until CommitChanges sends it.
            entry.Properties("authOrig").Value = miembros.ToArray
            ' This inner Try handles only the commit errors that have their own messages. Each
            ' shows its message and leaves the Sub, and the outer Finally still runs on Exit Sub.
            Try
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que se pueden recibir mensajes " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            ' Any other error ends here, including a failed lookup or a commit error not listed
            ' above.
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Añade el permiso de envio a dicho usuario
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto al que se le da el permiso</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Sub AddOrigUnauth(ByVal userDN As String, ByVal userDN2 As String)
        ' Appends the distinguished name of the object named userDN2 to the unauthOrig list of
        ' user userDN. The user is found by the first search; the same searcher is then
        ' re-targeted with a second filter to find the object being added.
        Dim entry As New DirectoryEntry()
        Dim entry2 As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y añadir el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' This filter has no objectClass clause, so userDN2 may name a user, a group or any
            ' other object with that sAMAccountName.
            search.Filter = "(&(sAMAccountName=" + userDN2 + "))"
            ' PropertiesToLoad keeps its earlier entry, so this second search loads both
            ' unauthOrig and distinguishedName.
            search.PropertiesToLoad.Add("distinguishedName")
            result = search.FindOne()
            entry2 = result.GetDirectoryEntry()
            entry2.Username = Settings.adminLogon
            entry2.Password = Settings.adminPassword
            entry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim miembros As New List(Of String)
            ' Existing values are copied first so the write below keeps them. Without this copy,
            ' the assignment would replace the whole list with a single DN.
            For Each objectAttribute As String In entry.Properties("unauthOrig")
                miembros.Add(objectAttribute)
            Next
            ' The list is not checked for an equal value before appending. Calling twice with the
            ' same names puts the DN into the written array a second time.
            miembros.Add(entry2.Properties("distinguishedName").Value.ToString)
            entry.Properties("unauthOrig").Value = miembros.ToArray
            Try
                ' One commit sends the full new list for the user. entry2 is only read, so nothing
                ' is committed on it.
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que no se pueden recibir mensajes " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Indica si los usuarios pertenecen a la lista de los no pueden enviar
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto que se da al que se le da el permiso</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Function IsInOrigUnauth(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        'Devuelve Verdadero si pertenece a la lista de los que NO pueden enviar
        Dim entry As New DirectoryEntry()
        ' Same test as IsInOrigAuth, but against unauthOrig. It returns True when any value
        ' contains, case-sensitively, the text GetUserDN returns for userDN2. The two checks read
        ' different attributes, so both can return True for the same pair.
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        IsInOrigUnauth = False
        Try
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            ' Only unauthOrig is requested, matching the attribute read in the loop below.
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            If result Is Nothing Then
                IsInOrigUnauth = False
            Else
                entry = result.GetDirectoryEntry()
                ' The loop checks every value and does not stop after the first match.
                For Each objectAttribute As String In entry.Properties("unauthOrig")
                    If objectAttribute.Contains(UserClass.GetUserDN(userDN2)) Then
                        IsInOrigUnauth = True
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Elimina un usuario a los que no se pueden recibir mensajes
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto que se da al que se le quita el permiso</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Sub RemoveOrigUnauth(ByVal userDN As String, ByVal userDN2 As String)
        ' Works like RemoveOrigAuth, but on unauthOrig, and the match ignores case. For example, a
        ' stored "cn=b,ou=x" is dropped when the returned text is "CN=B,OU=X".
        Dim entry As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y eliminar el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim miembros As New List(Of String)
            For Each objectAttribute As String In entry.Properties("unauthOrig")
                ' Here both sides are uppercased, so the match ignores case.
                If Not UCase(objectAttribute).Contains(UCase(UserClass.GetUserDN(userDN2))) Then
                    miembros.Add(objectAttribute)
                End If
            Next
            ' The filtered array replaces the whole attribute. If every value matched, an empty
            ' array is written.
            entry.Properties("unauthOrig").Value = miembros.ToArray
            Try
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que no se pueden recibir mensajes " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            ' Errors other than the three commit cases end here with the full exception text.
            MsgBox("Error al eliminar el usuario con permisos de envio a: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Cambia el permiso de envio a dicho usuario
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto al que se cambia el permiso</param>
    Public Shared Sub ChangeOrigAuth(ByVal userDN As String)
        ' Swaps the two lists on one user: authOrig receives the old unauthOrig values, and
        ' unauthOrig the old authOrig values. Example: authOrig {A,B} and unauthOrig {C} become
        ' authOrig {C} and unauthOrig {A,B}. Calling it twice restores the original lists.
        Dim entry As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y añadir el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=user) (sAMAccountName=" + userDN + "))"
            ' Both attributes are loaded because both are read and rewritten.
            search.PropertiesToLoad.Add("authOrig")
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim miembros As New List(Of String)
            ' Both lists are copied before either attribute is assigned. Otherwise the second copy
            ' would read the values just written.
            For Each objectAttribute As String In entry.Properties("authOrig")
                miembros.Add(objectAttribute)
            Next
            Dim miembros2 As New List(Of String)
            For Each objectAttribute As String In entry.Properties("unauthOrig")
                miembros2.Add(objectAttribute)
            Next
            ' Both assignments go out in one CommitChanges. If one attribute was empty, the other
            ' is empty afterwards.
            entry.Properties("authOrig").Value = miembros2.ToArray
            entry.Properties("unauthOrig").Value = miembros.ToArray
            Try
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para cambiar el usuario del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Elimina un grupo de los que no se pueden recibir mensajes
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto que se quita</param>
    ''' <param name="userDN2">Dirección ldap del objeto con los correos</param>
    Public Shared Sub RemoveOrigUnauthGroup(ByVal userDN As String, ByVal userDN2 As String)
        ' Same removal as RemoveOrigUnauth, case-insensitive, but the searched object must be a
        ' group. A user with the same account name is never matched.
        Dim entry As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y eliminar el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            ' objectClass=group is the only difference from the filter used for users.
            search.Filter = "(&(objectClass=group) (sAMAccountName=" + userDN + "))"
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim miembros As New List(Of String)
            For Each objectAttribute As String In entry.Properties("unauthOrig")
                If Not UCase(objectAttribute).Contains(UCase(UserClass.GetUserDN(userDN2))) Then
                    miembros.Add(objectAttribute)
                End If
            Next
            ' The filtered array replaces the group's unauthOrig values in one write.
            entry.Properties("unauthOrig").Value = miembros.ToArray
            Try
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que no se pueden recibir mensajes " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Error al eliminar el usuario con permisos de envio a: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Cambia el permiso de envio a un dicho grupo
    ''' </summary>
    ''' <param name="userDN">Dirección ldap del objeto al que se cambia</param>
    Public Shared Sub ChangeOrigAuthGroup(ByVal userDN As String)
        ' Group version of ChangeOrigAuth. The swap logic is identical and only the objectClass in
        ' the filter differs.
        Dim entry As New DirectoryEntry()
        Dim result As SearchResult
        Dim searchEntry As DirectoryEntry = Nothing, search As DirectorySearcher = Nothing
        Try
            'Coger los miembros del grupo y añadir el usuario
            searchEntry = New DirectoryEntry()
            search = New DirectorySearcher(searchEntry)
            search.SearchScope = SearchScope.Subtree
            search.Filter = "(&(objectClass=group) (sAMAccountName=" + userDN + "))"
            search.PropertiesToLoad.Add("authOrig")
            search.PropertiesToLoad.Add("unauthOrig")
            result = search.FindOne()
            entry = result.GetDirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Copies authOrig before anything is overwritten, so the swap below uses the original
            ' values.
            Dim miembros As New List(Of String)
            For Each objectAttribute As String In entry.Properties("authOrig")
                miembros.Add(objectAttribute)
            Next
            Dim miembros2 As New List(Of String)
            For Each objectAttribute As String In entry.Properties("unauthOrig")
                miembros2.Add(objectAttribute)
            Next
            ' authOrig takes the old unauthOrig values and unauthOrig the old authOrig values,
            ' committed together.
            entry.Properties("authOrig").Value = miembros2.ToArray
            entry.Properties("unauthOrig").Value = miembros.ToArray
            Try
                entry.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para cambiar el usuario del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa " + ex.Message)
                Exit Sub
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, no tiene el formato adecuado " + ex.Message)
                Exit Sub
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, al encontrarse fuera del rango " + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            ' Any error outside the three commit cases is shown with its full text and the method
            ' returns.
            MsgBox("Error al añadir el usuario con permisos de envio: " + ex.ToString)
        Finally
            entry.Dispose()
            searchEntry.Dispose()
            search.Dispose()
            result = Nothing
        End Try
    End Sub
End Class
'http://msdn.microsoft.com/en-us/library/bb332056.aspx
