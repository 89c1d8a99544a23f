' Maintains Active Directory accounts: renaming, deleting from an OU, changing the primary group,
' stripping group membership, clearing an attribute, and enabling, disabling or checking the
' disabled flag. Each routine follows one pattern: bind a DirectoryEntry using the class-level
' adminLogon and adminPassword, search by a sAMAccountName or cn passed through
' EscapeLdapFilterValue, take the first hit, reopen it by path, then change it and commit. Only
' ldapServerName and the two credential fields are shared between the methods, and they can be
' called in any order. Failures are reported through MsgBox or the console rather than thrown, and
' only isDisabled returns a value.
Imports System.Security.AccessControl
Imports System.DirectoryServices
Imports System.Windows.Forms
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Net.NetworkInformation
Partial Public Class GenericClass


    ''' <summary>
    ''' Renames the object found by sAMAccountName by moving it into its own parent container under
    ''' the new CN.
    ''' </summary>
    Public Shared Sub Rename(ByVal Name As String, ByVal newName As String, ByVal tipo As String)
        ' A DirectoryEntry with no path binds to the root of the current domain, so the search
        ' below covers the whole domain.
        Dim adRoot As New DirectoryEntry
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword
        adRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searchRoot As New DirectorySearcher
        searchRoot.SearchRoot = adRoot
        ' The value is escaped so that characters such as *, ( or ) in the name are matched
        ' literally and cannot change the filter.
        searchRoot.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"
        Dim SearchResultado As SearchResultCollection = searchRoot.FindAll
        If SearchResultado.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            ' The result is reopened by path and given the admin credentials, so reading the DN
            ' and the later move run under that account.
            Dim dEntry As New DirectoryEntry(SearchResultado(0).Path)
            dEntry.Username = adminLogon
            dEntry.Password = adminPassword
            dEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim newDEntry As String
            Dim distinguishedName As String = dEntry.Properties("distinguishedName").Value
            newDEntry = dEntry.Properties("distinguishedName").Value
            ' The DN is split on commas to find the parent container by dropping the first RDN.
            Dim largo() As String = newDEntry.Split(",")
            Dim primero As Integer = 1
            ' A piece ending in an odd number of backslashes ended at an escaped comma, so the
            ' first RDN continues into the next piece. For "CN=Smith\,
            ' John,OU=Staff,DC=ex,DC=com", piece 0 ends in one backslash, so primero becomes 2.
            ' Piece 1 " John" has none, so the loop stops.
            Do While (largo(primero - 1).Length - largo(primero - 1).TrimEnd("\"c).Length) Mod 2 = 1
                primero = primero + 1
            Loop
            ' Rebuilds the parent DN from primero onward. In the example that gives
            ' "OU=Staff,DC=ex,DC=com".
            newDEntry = largo(primero)
            Dim cont As Integer
            For cont = primero + 1 To largo.Length - 1
                newDEntry = newDEntry & "," & largo(cont)
            Next
            ' GetObject binds the parent container through ADSI with late binding, so MoveHere is
            ' resolved at run time.
            Dim objUser = GetObject("LDAP://" & ldapServerName & "/" & newDEntry, Nothing)
            Try
                ' Moving into the same container with a new "CN=" RDN renames the object in place.
                ' The prefix is always CN regardless of the object's actual RDN type.
                objUser.MoveHere("LDAP://" & ldapServerName & "/" & distinguishedName, "CN=" & newName)
            Catch exc2 As System.ArgumentNullException
                MsgBox("Error al renombrar el objeto, No se puede asignar un nombre con valor nulo " & exc2.Message)
            Catch exc1 As System.ArgumentException
                MsgBox("Error al renombrar el objeto, El tipo de dato del nuevo nombre no es válido " & exc1.Message)
            Catch exc As System.Data.DuplicateNameException
                MsgBox("Error al renombrar el objeto, Ya existe un elemento con ese nombre en el directorio activo " & exc.Message)
            End Try

        End If
        ' FindAll's collection holds unmanaged search resources, so it is disposed on both the
        ' found and not-found paths.
        SearchResultado.Dispose()
    End Sub
    ''' <summary>
    ''' The search is rooted at the given OU, so only objects beneath that OU can be found and
    ''' deleted.
    ''' </summary>
    Public Shared Sub RemoveFromOU(ByVal Name As String, ByVal OU As String)
        Dim adRoot As New DirectoryEntry("LDAP://" & ldapServerName & "/" & OU)
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword
        adRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searchRoot As New DirectorySearcher
        searchRoot.SearchRoot = adRoot
        searchRoot.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"
        Dim SearchResultado As SearchResultCollection = searchRoot.FindAll
        If SearchResultado.Count = 0 Then
            MsgBox("Elemento no existe")
        Else
            ' Objects whose isCriticalSystemObject attribute is TRUE are refused rather than
            ' deleted.
            If Not SearchResultado(0).GetDirectoryEntry.Properties("isCriticalSystemObject").Value Then
                ' The credentials are passed in the constructor, so the delete runs as the admin
                ' account.
                Dim entry As New DirectoryEntry(SearchResultado(0).Path, adminLogon, adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)
                Try
                    ' Removing the entry from its parent's Children collection deletes the object
                    ' from the directory immediately, with no CommitChanges needed.
                    entry.Parent.Children.Remove(entry)
                Catch exc As System.AccessViolationException
                    MsgBox("Error al eliminar el objeto, no tiene permisos para eliminar objeto s del directorio activo " & exc.Message)
                Catch exc1 As System.ArgumentNullException
                    MsgBox("Error al eliminar el objeto, no se ha encontrado el objeto a eliminar " & exc1.Message)
                Catch exc2 As System.FormatException
                    MsgBox("Error al eliminar el objeto, el objeto a eliminar no tiene un formato válido " & exc2.Message)
                End Try

            Else
                MsgBox("Ese objeto no se puede eliminar porque es crítico para el buen funcionamiento del directorio activo")
            End If
        End If
        SearchResultado.Dispose()
    End Sub
    ''' <summary>
    ''' Makes the named group the account's primary group by copying the group's primaryGroupToken
    ''' into the account's primaryGroupID.
    ''' </summary>
    Public Shared Sub setPrimaryGroup(ByVal Name As String, ByVal grupo As String)

        Dim rootEntry As New DirectoryEntry
        rootEntry.Username = adminLogon
        rootEntry.Password = adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' One searcher serves both lookups. Its Filter is replaced before the second FindOne.
        Dim root As New DirectorySearcher(rootEntry)

        ' Groups are matched by cn, not sAMAccountName, and FindOne takes the first match anywhere
        ' in the subtree.
        root.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(grupo) & "))"
        root.SearchScope = SearchScope.Subtree
        Dim resultadoPadre As SearchResult = root.FindOne
        If resultadoPadre Is Nothing Then
            MsgBox("Grupo no existe")
            Return
        End If
        Dim dePadre As New DirectoryEntry(resultadoPadre.Path)
        dePadre.Username = adminLogon
        dePadre.Password = adminPassword
        dePadre.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim primaryGroupToken As Integer
        ' primaryGroupToken is a constructed attribute, so it must be requested explicitly through
        ' RefreshCache before Properties can return it.
        dePadre.RefreshCache(New String() {"primaryGroupToken"})
        primaryGroupToken = dePadre.Properties("primaryGroupToken").Value

        root.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(Name) & ")"
        root.SearchScope = SearchScope.Subtree
        Dim resultadoHijo As SearchResult = root.FindOne
        If resultadoHijo Is Nothing Then
            MsgBox("Usuario no existe")
            Return
        End If
        Dim deHijo As New DirectoryEntry(resultadoHijo.Path)
        deHijo.Username = adminLogon
        deHijo.Password = adminPassword
        deHijo.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The directory accepts this value only for a group the account already belongs to, so
        ' CommitChanges fails otherwise.
        deHijo.Properties("primaryGroupID").Value = primaryGroupToken
        Try
            deHijo.CommitChanges()
        Catch exc As System.UnauthorizedAccessException
            MsgBox("Error, no tiene permisos para establecer el grupo primario del equipo " & exc.Message)
        Catch exc1 As System.ArgumentNullException
            MsgBox("Error, no se puede asignar un null como grupo primario del equipo " & exc1.Message)
        Catch exc2 As System.FormatException
            MsgBox("Error, el formato del grupo que se quiere asignar al equipo no es aceptable " & exc2.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Removes the account's DN from the member attribute of every group whose cn matches, because
    ''' FindAll can return several same-named groups.
    ''' </summary>
    Public Shared Sub RemoveMemberOfGroup(ByVal Name As String, ByVal Group As String)
        Dim adRoot As New DirectoryEntry
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword
        adRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim deSearchRoot As New DirectorySearcher(adRoot)
        Dim deSearchRoot1 As New DirectorySearcher(adRoot)
        Dim srResult1 As SearchResult
        Dim srResults1 As SearchResultCollection

        Dim userEntry As DirectoryEntry

        deSearchRoot1.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(Name) & ")"
        deSearchRoot1.SearchScope = SearchScope.Subtree

        Dim srResults As SearchResultCollection = deSearchRoot1.FindAll
        If srResults.Count = 0 Then
            srResults.Dispose()
            MsgBox("Usuario no existe")
            Return
        End If
        userEntry = New DirectoryEntry(srResults(0).Path)
        srResults.Dispose()

        ' This is the member DN to strip.
        Dim propertyDn = userEntry.Properties("distinguishedName").Value.ToString

        deSearchRoot.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(Group) & "))"
        deSearchRoot.SearchScope = SearchScope.Subtree
        srResults1 = deSearchRoot.FindAll
        Dim i, k As Integer


        If srResults1.Count > 0 Then
            ' Each group is committed on its own, so a failure in one group shows a message and
            ' the loop goes on to the rest.
            For Each srResult1 In srResults1

                Dim Padre As New DirectoryEntry(srResult1.Path)
                ' RefreshCache loads the current member values so that the rewrite starts from the
                ' directory's state.
                Padre.RefreshCache(New String() {"member"})
                ' A group with no members has nothing to strip and is skipped without a commit.
                If Padre.Properties("member").Value Is Nothing Then Continue For

                'si el atributo member es un string lo elimina sin itera.
                'Si no hace otras cosas, Si ese unico objeto es en sí el que pasado como parámetro, se queda vacío.
                If (Padre.Properties("member").Value.GetType() <> GetType(String)) Then

                    ' With several members, Value is an Object array. The attribute is cleared and
                    ' every value except the matching DN is added back. For members A, B and C
                    ' where B is the account, A and C remain. The comparison is an exact,
                    ' case-sensitive string match.
                    Dim array() As Object = Padre.Properties("member").Value
                    Dim newarray(array.Length - 1) As String
                    If (array IsNot Nothing) Then
                        Padre.Properties("member").Clear()
                        i = 0
                        For k = 0 To array.Length - 1
                            If (array(k).ToString() <> propertyDn) Then
                                Padre.Properties("member").Add(array(k))
                                i = i + 1
                            End If
                        Next
                    End If
                ElseIf Padre.Properties("member").Value.ToString() = propertyDn Then
                    Padre.Properties("member").Clear()
                End If

                Try
                    Padre.CommitChanges()
                Catch exc1 As System.UnauthorizedAccessException
                    MsgBox("No tiene permisos para establecer que el equipo deje de ser miembro del grupo " & exc1.Message)
                Catch exc As System.ArgumentNullException
                    MsgBox("Error al establecer que el equipo deje de ser miembro del grupo, el grupo o el equipo es nulo " & exc.Message)
                Catch exc2 As System.FormatException
                    MsgBox("Error al establecer que el equipo deje de ser miembro del grupo, el grupo o el equipo no tiene un formato válido " & exc2.Message)
                End Try
            Next
        Else
            MsgBox("No encuentro grupo")
        End If
        srResults1.Dispose()
    End Sub
    ''' <summary>
    ''' Removes every value of the named attribute on the account. The attribute name is used
    ''' exactly as passed.
    ''' </summary>
    Public Shared Sub ClearProperty(ByVal UserName As String, ByVal UserProperty As String)

        Dim adRoot As New DirectoryEntry
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword

        adRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim deSearchRoot As New DirectorySearcher(adRoot)
        deSearchRoot.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(UserName) & ")"
        deSearchRoot.SearchScope = SearchScope.Subtree
        Dim srResults As SearchResultCollection = deSearchRoot.FindAll
        If srResults.Count = 0 Then
            MsgBox("Error obteniendo datos")
        Else
            Dim objUser As New DirectoryEntry(srResults(0).Path)
            objUser.Username = adminLogon
            objUser.Password = adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Clear only stages the removal in the property cache. Nothing changes in the
            ' directory until CommitChanges succeeds.
            objUser.Properties(UserProperty).Clear()

            Try
                objUser.CommitChanges()
            Catch exc As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para eliminar los elementos de " & UserProperty & exc.Message)
            Catch exc1 As System.ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & exc1.Message)
            End Try

            ' Closing releases the bound object whether or not the commit succeeded, since the
            ' caught exceptions do not leave the method.
            objUser.Close()
        End If
        srResults.Dispose()
    End Sub
    ''' <summary>
    ''' Enables an account with one read-modify-write commit of userAccountControl.
    ''' </summary>
    Public Shared Sub EnableAccount(ByVal Name As String)
        ' No AuthenticationType is set here, so the library default applies to both the search and
        ' the write.
        Dim adRoot As New DirectoryEntry
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword
        Dim search As New DirectorySearcher(adRoot)
        search.Filter = "(SAMAccountName=" & EscapeLdapFilterValue(Name) & ")"
        search.SearchScope = SearchScope.Subtree

        Dim res As SearchResult = search.FindOne

        If Not (res Is Nothing) Then
            Dim de As DirectoryEntry = New DirectoryEntry(res.Path)
            de.Username = adminLogon
            de.Password = adminPassword
            ' The Object value is converted to Int32 so that bitwise operators can be applied.
            Dim val As Int32 = de.Properties("userAccountControl").Value
            ' Bit &H2 is the ACCOUNTDISABLE flag. Clearing it leaves all other flags intact: 514
            ' (&H202) becomes 512.
            de.Properties("userAccountControl").Value = val And Not &H2
            Try
                de.CommitChanges()
            Catch exc As System.UnauthorizedAccessException
                MsgBox("Error al habilitar la cuenta, no tiene permisos para habilitar la cuenta " & exc.Message)
            Catch exc1 As System.Data.ConstraintException
                MsgBox("Error al habilitar la cuenta, el habilitar la cuenta viola una regla preexistente " & exc1.Message)
            Catch exc2 As System.ArgumentNullException
                MsgBox("Error al habilitar la cuenta, no se ha encontrado el objeto a habilitar " & exc2.Message)
            End Try
            de.Close()
        Else
            MsgBox("Usuario no existe")
        End If
        adRoot.Close()
    End Sub
    ''' <summary>
    ''' Sets the disable flag. The search runs under the process's own identity because adRoot has
    ''' no credentials, and only the write uses the admin account.
    ''' </summary>
    Public Shared Sub DisableAccount(ByVal Name As String)
        Dim adRoot As New DirectoryEntry()
        Dim search As New DirectorySearcher(adRoot)
        search.Filter = "(SAMAccountName=" & EscapeLdapFilterValue(Name) & ")"
        search.SearchScope = SearchScope.Subtree

        Dim res As SearchResult = search.FindOne
        If Not (res Is Nothing) Then
            Dim de As New DirectoryEntry(res.Path)
            de.Username = adminLogon
            de.Password = adminPassword
            Dim I As Int32 = de.Properties("userAccountControl").Value
            ' OR-ing in &H2 turns 512 into 514. An account that is already disabled stays at 514,
            ' so repeated calls are harmless.
            de.Properties("userAccountControl").Value = I Or &H2

            Try
                de.CommitChanges()
            Catch exc As System.UnauthorizedAccessException
                MsgBox("Error al deshabilitar la cuenta, no tiene permisos para deshabilitar la cuenta " & exc.Message)
            Catch exc1 As System.Data.ConstraintException
                MsgBox("Error al deshabilitar la cuenta, el habilitar la cuenta viola una regla preexistente " & exc1.Message)
            Catch exc2 As System.ArgumentNullException
                MsgBox("Error al deshabilitar la cuenta, no se ha encontrado el objeto a deshabilitar " & exc2.Message)
            End Try

            de.Close()
        Else
            ' A missing account is reported on the console here, not in a message box as in
            ' EnableAccount.
            Console.WriteLine("Usuario no existe")
        End If
        adRoot.Close()
    End Sub
    ''' <summary>
    ''' Returns True only when the account exists and its disable bit is set. A missing account, a
    ''' clear bit and every caught exception all fall through to the Boolean default of False.
    ''' </summary>
    Public Shared Function isDisabled(ByVal Name As String) As Boolean
        Dim adRoot As New DirectoryEntry
        adRoot.Username = adminLogon
        adRoot.Password = adminPassword
        adRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim search As New DirectorySearcher(adRoot)
        search.Filter = "(&(SAMAccountName=" & EscapeLdapFilterValue(Name) & "))"
        search.SearchScope = SearchScope.Subtree
        Dim res As SearchResult = search.FindOne
        If Not (res Is Nothing) Then
            ' The entry is read without explicit credentials, so the read uses the process
            ' identity.
            Dim entry As New DirectoryEntry(res.Path)

            Try
                Dim valor As Int32 = entry.Properties("userAccountControl").Value
                ' The test masks only bit &H2. 66048 (&H10200) gives 0 and returns False, while
                ' 66050 gives 2 and returns True.
                If ((valor And &H2) <> 0) Then
                    Return True
                End If
            Catch exc As System.FormatException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error de formato del dato que establece si el objeto está deshabilitado  " & exc.Message)
            Catch exc1 As System.AccessViolationException
                MsgBox("Error al comprobar si el objeto está deshabilitado, No tienes permisos para acceder al dato que establece si el objeto está deshabilitado " & exc1.Message)
            Catch exc2 As System.ArgumentOutOfRangeException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se ha intentado obtener un dato con un índice fuera de rango " & exc2.Message)
            Catch exc3 As System.OperationCanceledException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se está intentando obtener un dato involucrado en una operación cancelada " & exc3.Message)
            Catch exc4 As System.Data.OperationAbortedException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se está intentando obtener un dato involucrado en una operación abortada " & exc4.Message)
            Catch exc5 As System.OutOfMemoryException
                MsgBox("Error al comprobar si el objeto está deshabilitado, La memoria está totalmente ocupada " & exc5.Message)
            Catch exc6 As System.FieldAccessException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error al acceder a al ubicación física del dato " & exc6.Message)
            Catch exc7 As System.MissingFieldException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error al acceder a al ubicación física del dato, no existe " & exc7.Message)
            End Try


            entry.Close()
        Else
            MsgBox("Usuario no existe")
        End If
        adRoot.Close()
    End Function


End Class
