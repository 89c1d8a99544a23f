' Mail-enables and mail-disables Active Directory groups and edits per-object Exchange mail
' attributes: outgoing and incoming size limits, the authenticated-senders flag and the list of
' accepted originators. It also answers whether an SMTP proxy address is already in use. Each
' public routine first finds its target by sAMAccountName with a DirectorySearcher rooted at a
' default DirectoryEntry. It then opens the result as a DirectoryEntry, applies
' Settings.adminLogon and Settings.adminPassword with secure, delegated authentication, stages
' property changes and calls CommitChanges. Every value placed in a search filter passes through
' EscapeFilterValue first. Failures are shown with MsgBox rather than rethrown, except in
' EmailAddressExists.
Imports System.DirectoryServices
Partial Public Class MailClass

    '================================================================================================
    ' Procedure: Group_MailEnable
    ' Purpose: Da permisos de email a un grupo.
    Public Shared Sub Group_MailEnable(ByVal GName As String, ByVal AdminGroup As String, ByVal GroupAlias As String)

        ' Errors outside the commit are written to the console and shown to the user.
        Try
            ' Primero obtener el nombre de ruta del grupo
            Dim entry2 As New DirectoryEntry
            Dim mySearcher1 As DirectorySearcher

            ' A DirectoryEntry created without a path refers to the default domain, so the subtree
            ' search below covers that domain. The credentials are set before the searcher first
            ' uses the entry.
            entry2.Username = Settings.adminLogon
            entry2.Password = Settings.adminPassword
            entry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            mySearcher1 = New DirectorySearcher
            mySearcher1.SearchRoot = entry2

            ' Escaping keeps the account name from changing the filter's structure. For GName
            ' "ventas(old)" the filter gets "ventas\28old\29", so the parentheses cannot close the
            ' filter early.
            mySearcher1.Filter = ("(&(objectClass=group) (sAMAccountName=" + EscapeFilterValue(GName) + "))")

            Dim resultado1 As SearchResultCollection = mySearcher1.FindAll
            Dim ruta, rutaCrearGrupo As String
            ' Only the first match is used. With no match the user is told, and the three search
            ' objects are disposed here because the Return skips the disposal that follows.
            If resultado1.Count <> 0 Then
                ruta = resultado1(0).Path
            Else
                MsgBox("El grupo no existe")
                resultado1.Dispose()
                mySearcher1.Dispose()
                entry2.Dispose()
                Return
            End If
            resultado1.Dispose()
            mySearcher1.Dispose()
            entry2.Dispose()

            ' RootDSE supplies the configuration naming context, and the msExchAdminGroup objects
            ' are searched for there.
            Dim objRootDSE As New DirectoryEntry("LDAP://RootDSE")

            objRootDSE.Username = Settings.adminLogon
            objRootDSE.Password = Settings.adminPassword
            objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim strADSPath As String = "LDAP://" + _
            objRootDSE.Properties("configurationNamingContext").Value

            ' DE and DS get no credentials, so this search runs under the identity of the current
            ' process, unlike the group lookup above.
            Dim DE As New DirectoryEntry(strADSPath)
            Dim DS As New DirectorySearcher(DE)
            Dim orgDE As DirectoryEntry
            DS.Filter = "(&(objectCategory=msExchAdminGroup))"
            DS.SearchScope = SearchScope.Subtree
            Dim resultado3 As SearchResultCollection = DS.FindAll
            Dim CompleteDN As String
            Dim i As Integer
            If resultado3.Count <> 0 Then
                ' Every administrative group found is checked. If several share the cn given in
                ' AdminGroup, the legacyExchangeDN of the last one scanned wins. Each entry is
                ' disposed inside the loop whether or not it matched.
                For i = 0 To resultado3.Count - 1
                    Dim adminEntry As DirectoryEntry = resultado3(i).GetDirectoryEntry
                    If AdminGroup = adminEntry.Properties("cn").Value.ToString Then
                        CompleteDN = adminEntry.Properties("legacyExchangeDN").value.ToString
                    End If
                    adminEntry.Dispose()
                Next
                ' This covers the case where groups were found but none has the requested cn, so
                ' CompleteDN is still Nothing.
                If CompleteDN Is Nothing Then MsgBox("Error con el Grupo Administrativo")
            Else
                ' The procedure stops after this message.
                MsgBox("Error con el Grupo Administrativo")
            End If
            resultado3.Dispose()
            DS.Dispose()
            DE.Dispose()
            objRootDSE.Dispose()
            ' A missing administrative group ends the procedure here, after every
            ' configuration-partition object has been released, so no attribute is written to the
            ' group.
            If CompleteDN Is Nothing Then
                Return
            End If
            'Asignar atributos legacyExchangeDN y mailNickname

            Dim entry As New DirectoryEntry(ruta)
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim AccountName As String = entry.Properties("sAMAccountname").value

            'ponemos el LegacyExchange
            Dim group As New DirectoryEntry(rutaCrearGrupo)
            group.Username = Settings.adminLogon
            group.Password = Settings.adminPassword
            group.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The value is built from the administrative group's DN. With CompleteDN
            ' "/o=Org/ou=Admins" and GroupAlias "ventas", the group gets
            ' "/o=Org/ou=Admins/cn=Recipients/cn=ventas". The same alias also becomes
            ' mailNickName.
            Dim LegacyExchangeDN As String = CompleteDN + "/cn=Recipients/cn=" + GroupAlias

            ' Both values are only staged in the entry's property cache here. Nothing reaches the
            ' directory until CommitChanges.
            entry.Properties("legacyExchangeDN").Value = LegacyExchangeDN
            entry.Properties("mailNickName").Value = GroupAlias

            ' Only permission, null-argument and format failures of the commit get a specific
            ' message. Any other exception, such as a COM error returned by the directory, falls
            ' through to the outer Catch.
            Try
                entry.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("Error al habilitar el correo del nuevo grupo, No tiene permisos para poder hacerlo " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("Error al habilitar el correo del nuevo grupo, No se pueden introducir argumentos nulos " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("Error al habilitar el correo del nuevo grupo, El formato de los datos no es el adecuado " & objError.Message)
            End Try
            ' These Dispose calls run only when the commit succeeds or one of the three inner
            ' handlers catches its error. An exception that reaches the outer handler skips them.
            entry.Dispose()
            group.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex)
            MsgBox("Error al habilitar el correo del grupo " & ex.Message)
        End Try

    End Sub

    '================================================================================================
    ' Procedure: Group_MailDisable
    ' Purpose: elimina los permisos de correo electrónico de un grupo.
    Public Shared Sub Group_MailDisable(ByVal GName As String)

        ' Errors outside the commit are written to the console and shown to the user.
        Try
            ' First get the group path
            Dim entry2 As New DirectoryEntry
            Dim mySearcher As DirectorySearcher

            entry2.Username = Settings.adminLogon
            entry2.Password = Settings.adminPassword
            entry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            mySearcher = New DirectorySearcher
            mySearcher.SearchRoot = entry2

            ' The lookup matches the one in Group_MailEnable: a group by escaped account name,
            ' with only the first result used.
            mySearcher.Filter = ("(&(objectClass=group) (sAMAccountName=" + EscapeFilterValue(GName) + "))")

            Dim resultado1 As SearchResultCollection = mySearcher.FindAll
            Dim ruta As String
            If resultado1.Count <> 0 Then
                ruta = resultado1(0).Path
            Else
                MsgBox("El grupo no existe")
                resultado1.Dispose()
                mySearcher.Dispose()
                entry2.Dispose()
                Return
            End If
            resultado1.Dispose()
            mySearcher.Dispose()
            entry2.Dispose()
            ' The group is reopened with the admin credentials at the path found above. Both
            ' legacyExchangeDN and mailNickName are cleared and committed, removing the two values
            ' that Group_MailEnable writes.
            Dim entry As New DirectoryEntry(ruta)
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim AccountName As String = entry.Properties("sAMAccountname").value

            'Modificar Atributos Buzon Correo 
            entry.Properties("legacyExchangeDN").Clear()
            entry.Properties("mailNickName").Clear()

            ' As in Group_MailEnable, only three exception types are handled here. Any other error
            ' reaches the outer Catch, which writes it to the console and skips the Dispose below.
            Try
                entry.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, No tiene permisos para poder hacerlo " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, No se pueden introducir argumentos nulos " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, El formato de los datos no es el adecuado " & objError.Message)
            End Try
            entry.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex)
            MsgBox("Error al deshabilitar el correo del grupo " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one object under the default domain has a proxy address equal to
    ''' "smtp:" plus emailAddress, and False otherwise. FindAll runs before the Try, so a failure of
    ''' the search propagates to the caller. The Finally releases the results, searcher and root
    ''' entry after the return value has been chosen.
    ''' </summary>
    Shared Function EmailAddressExists(ByVal emailAddress As String) As Boolean
        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Buscar la entrada que tenga la dirección de correo
        Dim mySearcher As New DirectorySearcher
        mySearcher.SearchRoot = entry

        ' The address is escaped before the prefix is added. A value of "user*x" becomes
        ' proxyAddresses=smtp:user\2ax, so the asterisk is matched literally instead of acting as
        ' a wildcard.
        mySearcher.Filter = ("(&(proxyAddresses=smtp:" + EscapeFilterValue(emailAddress) + "))")
        Dim resultado1 As SearchResultCollection = mySearcher.FindAll

        Try
            If resultado1.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Finally
            resultado1.Dispose()
            mySearcher.Dispose()
            entry.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sets the outgoing message size limit in submissionContLength on the user whose
    ''' sAMAccountName equals userDN; the value is matched as an account name, not as a
    ''' distinguished name. A size of -1 clears the attribute, and any other value, including 0, is
    ''' written as given. If no user matches, FindOne returns Nothing, the call on sr throws, and
    ''' the outer Catch shows the full exception text with nothing written.
    ''' </summary>
    Public Shared Sub SetSendingMessageSize(ByVal userDN As String, ByVal size As Integer)

        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing
        ' Establecer el tamaño máximo de mensajes de salida
        Try
            ' The searcher is rooted at a DirectoryEntry without credentials, so the lookup runs
            ' under the process identity. The admin credentials are applied only to the found
            ' entry, before it is changed.
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            deSearch.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("submissionContLength")
            sr = deSearch.FindOne
            de = sr.GetDirectoryEntry

            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' -1 is the only value that clears the attribute. Assigning Nothing to Value empties
            ' the property collection, and the commit then removes submissionContLength from the
            ' account.
            If size = -1 Then
                de.Properties("submissionContLength").value = Nothing
            Else
                de.Properties("submissionContLength").Value = size
            End If


            ' The inner handlers cover only the commit. They also list ArithmeticException, and
            ' every other exception goes to the outer Catch.
            Try
                de.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de salida " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de salida no puede ser nulo " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de salida no es válido" & objError.Message)
            Catch objError As System.ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de salida no es válido " & objError.Message)
            End Try
        Catch Exc As Exception
            MsgBox("Error al modificar el tamaño del mensaje de salida : " & Exc.ToString)
        Finally
            ' The Finally runs on every path. de holds either the found entry or, if the lookup
            ' failed, the empty entry created at its declaration, so Dispose always has an object
            ' to release.
            de.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as SetSendingMessageSize but writes the incoming limit,
    ''' delivContLength, on a user account. A size of -1 clears it and any other number is stored.
    ''' </summary>
    Public Shared Sub SetReceptionMessageSize(ByVal userDN As String, ByVal size As Integer)

        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing
        Try
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            deSearch.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("delivContLength")
            sr = deSearch.FindOne
            de = sr.GetDirectoryEntry
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' With size -1 the property is emptied, so the commit deletes delivContLength instead
            ' of storing a number.
            If size = -1 Then
                de.Properties("delivContLength").value = Nothing
            Else
                de.Properties("delivContLength").Value = size
            End If

            Try
                de.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de entrada " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de entrada no puede ser nulo " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de entrada no es válido" & objError.Message)
            Catch objError As System.ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de entrada no es válido " & objError.Message)
            End Try
        Catch Exc As Exception
            MsgBox("Error al modificar el tamaño del mensaje de entrada : " & Exc.ToString)
        Finally
            de.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Group version of SetReceptionMessageSize. Its filter requires objectClass=group, so a user
    ''' with the same account name is never matched, and the same -1 rule applies.
    ''' </summary>
    Public Shared Sub SetReceptionMessageSizeGroup(ByVal userDN As String, ByVal size As Integer)

        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing
        Try
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            ' The userDN parameter holds the group's sAMAccountName, escaped like every other
            ' filter value.
            deSearch.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("delivContLength")
            sr = deSearch.FindOne
            de = sr.GetDirectoryEntry
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            If size = -1 Then
                de.Properties("delivContLength").value = Nothing
            Else
                de.Properties("delivContLength").Value = size
            End If

            Try
                de.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de entrada " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de entrada no puede ser nulo " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de entrada no es válido" & objError.Message)
            Catch objError As System.ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de entrada no es válido " & objError.Message)
            End Try
        Catch Exc As Exception
            MsgBox("Error al modificar el tamaño del mensaje de entrada : " & Exc.ToString)
        Finally
            de.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try

    End Sub

    'Recibir mensajes solo de Usuarios Autentificados
    Public Shared Sub SetMailRequireAuthToSendTo(ByVal userDN As String, ByVal requireAuth As Boolean)

        ' Writes requireAuth straight into msExchRequireAuthToSendTo. Both True and False are
        ' stored as values, and no input clears the attribute.
        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing
        Try
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            ' This filter has no objectClass term, unlike the other setters. The first object of
            ' any class with that sAMAccountName is the one updated.
            deSearch.Filter = "(&(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("msExchRequireAuthToSendTo")
            sr = deSearch.FindOne
            de = sr.GetDirectoryEntry
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            de.Properties("msExchRequireAuthToSendTo").Value = requireAuth

            Try
                de.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para establecer recibir mensajes solo de Usuarios Autentificados " & objError.Message)
            Catch objError As System.ArgumentNullException
                MsgBox("El dato que establece que solo se puedan recibir mensajes de usuarios autentificados no puede ser nulo" & objError.Message)
            Catch objError As System.FormatException
                MsgBox("El dato que establece que solo se puedan recibir mensajes de usuarios autentificados debe ser un boolean " & objError.Message)
            End Try
        Catch Exc As Exception
            MsgBox("Error al establecer recibir mensajes solo de Usuarios Autentificados : " & Exc.ToString)

        Finally
            de.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Group version of SetMailRequireAuthToSendTo, limited to objectClass=group. It has no inner
    ''' handler around CommitChanges, so every failure, permission errors included, is shown by the
    ''' single outer Catch with the full exception text.
    ''' </summary>
    Public Shared Sub SetMailRequireAuthToSendToGroup(ByVal userDN As String, ByVal requireAuth As Boolean)

        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing
        Try
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            deSearch.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("msExchRequireAuthToSendTo")
            sr = deSearch.FindOne
            de = sr.GetDirectoryEntry
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            de.Properties("msExchRequireAuthToSendTo").Value = requireAuth

            de.CommitChanges()

        Catch Exc As Exception
            MsgBox("Error al establecer recibir mensajes solo de Usuarios Autentificados : " & Exc.ToString)

        Finally
            de.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Appends the distinguished name of the account named userDN2 to the authOrig values of the
    ''' user named userDN, keeping the values already present; both parameters are sAMAccountNames.
    ''' For example, if authOrig holds one DN, the committed attribute holds two, with the old one
    ''' first and the new one last.
    ''' </summary>
    Public Shared Sub AddOrigAuth(ByVal userDN As String, ByVal userDN2 As String)
        Dim sr As SearchResult
        Dim de As New DirectoryEntry
        Dim deUser1 As New DirectoryEntry
        Dim deSearch As DirectorySearcher = Nothing
        Dim deUser As DirectoryEntry = Nothing

        Try
            deUser = New DirectoryEntry
            deSearch = New DirectorySearcher(deUser)
            deSearch.SearchScope = SearchScope.Subtree
            deSearch.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            deSearch.PropertiesToLoad.Add("authOrig")
            sr = deSearch.FindOne

            de = sr.GetDirectoryEntry

            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The same searcher is reused. Its filter is replaced, and distinguishedName is added
            ' to the properties it already loads. The new filter has no objectClass term, so the
            ' second account may be a user, group or any other object with that name.
            deSearch.Filter = "(&(sAMAccountName=" + EscapeFilterValue(userDN2) + "))"
            deSearch.PropertiesToLoad.Add("distinguishedName")
            ' If the second account does not exist, sr becomes Nothing and the next line throws
            ' into the outer Catch, leaving authOrig unchanged.
            sr = deSearch.FindOne

            deUser1 = sr.GetDirectoryEntry

            deUser1.Username = Settings.adminLogon
            deUser1.Password = Settings.adminPassword
            deUser1.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim aux As New List(Of String)

            ' The existing values are copied in their current order so that the array assigned
            ' below replaces the whole attribute with the old values plus the new one. An empty
            ' attribute yields a one-element list.
            For Each Direccion As String In de.Properties("authOrig")
                aux.Add(Direccion)
            Next

            aux.Add(deUser1.Properties("distinguishedName").Value.ToString())
            ' Assigning an array makes the property hold every element as a separate value of the
            ' multi-valued attribute.
            de.Properties("authOrig").Value = aux.ToArray

            ' Only permission, format and index errors from the commit get their own messages
            ' here. Any other error is shown by the outer Catch.
            Try
                de.CommitChanges()
            Catch objError As System.UnauthorizedAccessException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que se pueden recibir mensajes " & objError.Message)
            Catch objError As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " & objError.Message)
            Catch objError As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " & objError.Message)
            End Try
        Catch Exc As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & Exc.ToString)

        Finally
            ' deUser1 and de were both created at their declarations and later replaced by found
            ' entries, so Dispose releases whichever object each variable holds at that point.
            de.Dispose()
            deUser1.Dispose()
            deUser.Dispose()
            deSearch.Dispose()
            sr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Makes a string fit to embed in an LDAP filter. Backslash, asterisk, both parentheses and NUL
    ''' are each replaced by a backslash followed by the character's two-digit hex code, and every
    ''' other character passes through unchanged. For example, "a*(b)" becomes "a\2a\28b\29". A
    ''' Nothing input is returned as Nothing without any processing.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                ' Each character is handled once in a single pass, so the backslashes added by the
                ' other cases are never escaped again.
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

End Class
