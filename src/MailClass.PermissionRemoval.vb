' Removes access control entries for one trustee, either from an Exchange mailbox's rights or from
' the security descriptor of a directory user or computer object. Each routine binds with the
' class's admin logon and password and reads the discretionary ACL. It collects the matching
' entries into a list, removes them, writes the descriptor back and commits. The user and computer
' routines first turn a permission label into an access mask and, for property or extended rights,
' an object-type GUID and ACE type. They then remove only entries whose trustee, type, mask and
' GUID all match. Commit failures from missing rights or constraint violations are shown in a
' message box rather than thrown.
Imports System.Text.RegularExpressions
Imports System.IO
Partial Class MailClass

    ''' <summary>
    ''' Removes every ACE in the mailbox rights whose trustee equals the string GetTrustee returns
    ''' for User, whatever its mask or type; logonU is the sAMAccountName used to locate the
    ''' account.
    ''' </summary>
    Public Shared Sub RemoveAcesMailbox(ByVal User As String, ByVal logonU As String)


        Dim searchRoot As New DirectoryServices.DirectoryEntry
        searchRoot.Username = adminLogon
        searchRoot.Password = adminPassword
        searchRoot.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim search As New DirectoryServices.DirectorySearcher(searchRoot)
        ' The LDAP filter special characters are escaped as hex codes. Backslash is replaced first
        ' so the backslashes introduced by the later replacements are not escaped again; for
        ' example "a*b" becomes "a\2ab".
        search.Filter = "(&(sAMAccountName=" & Replace(Replace(Replace(Replace(logonU, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29") & "))"
        search.SearchScope = DirectoryServices.SearchScope.Subtree

        ' The search runs over the whole subtree, and the first hit is taken as the account to
        ' edit.
        Dim results As DirectoryServices.SearchResultCollection = search.FindAll()
        Dim users2 As New List(Of String)
        ' Only the path string of the first result is kept, which is why the collection can be
        ' disposed right after.
        Dim objectEntry As New DirectoryServices.DirectoryEntry(results(0).Path)
        results.Dispose()
        objectEntry.Username = adminLogon
        objectEntry.Password = adminPassword
        objectEntry.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        ' The mailbox rights come from the CDOEXM interface on the entry's native object, not from
        ' an LDAP attribute, so edits go through MailboxRights.
        Dim mailbox As CDOEXM.IExchangeMailbox = objectEntry.NativeObject
        Dim mailboxRights As ActiveDs.SecurityDescriptor = mailbox.MailboxRights
        Dim DACL As ActiveDs.AccessControlList = mailboxRights.DiscretionaryAcl
        Dim ACE As Object = CreateObject("AccessControlEntry")
        Dim trustee As String
        ' Matching below is an exact string comparison with each ACE's trustee, so GetTrustee must
        ' return the same form the ACL stores.
        trustee = GetTrustee(User)

        ' Matches are gathered first and removed in a second loop so the ACL is not changed while
        ' it is being enumerated.
        Dim quitar As New List(Of Object)
        For Each ACE In DACL
            If ACE.trustee = trustee Then
                quitar.Add(ACE)
            End If
        Next
        For Each ACE In quitar
            DACL.RemoveAce(ACE)
        Next
        ' The edited ACL is assigned back to the descriptor and the descriptor back to the
        ' mailbox; without both assignments CommitChanges has nothing new to save.
        mailboxRights.DiscretionaryAcl = DACL
        mailbox.MailboxRights = mailboxRights
        ' Only the two exception types below are caught and reported; any other commit error
        ' propagates to the caller.
        Try
            ' Save changes to property
            objectEntry.CommitChanges()
        Catch ex1 As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al usuario " & User & ex1.Message())
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al quitar los permisos al usuario " & User & " se viola una restricción " & ex.Message())
        End Try
        objectEntry.Dispose()
        search.Dispose()
        searchRoot.Dispose()
    End Sub
    ''' <summary>
    ''' Removes the ACEs on a user object that match one named permission for User. logonU is
    ''' appended after the server name to build the LDAP path. tipo "Allow" selects the allow ACE
    ''' types, and any other value selects the other pair.
    ''' </summary>
    Public Shared Sub RemoveAceFromDaclUserNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim searchRoot As New DirectoryServices.DirectoryEntry
        searchRoot.Username = adminLogon
        searchRoot.Password = adminPassword
        searchRoot.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim users2 As New List(Of String)
        Dim Ace As Object
        Dim aceT As Object
        Dim guid As String = "vacio"
        Dim objectEntry As DirectoryServices.DirectoryEntry
        Dim objectTypeGuid As String
        Dim AC As Object
        Dim DACL As ActiveDs.AccessControlList

        ' Contains is used here, so any label that includes "Control total" maps to the
        ' full-control mask; all other labels must match exactly, including the double spaces in
        ' some of them.
        If Permission.Contains("Control total") Then
            AC = 983551
        ElseIf Permission = "Lectura" Then
            AC = 131092
        ElseIf Permission = "Escritura" Then
            AC = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            AC = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            AC = 2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' Several labels share mask 256 and differ only by the key stored in guid, which later
            ' chooses the object-type GUID.
            AC = 256
            guid = "auth"
        ElseIf Permission = "cambio Password" Then
            AC = 256
            guid = "cPass"
        ElseIf Permission = "Recibir como" Then
            AC = 256
            guid = "recAs"
        ElseIf Permission = "Reset password" Then
            AC = 256
            guid = "Rpass"
        ElseIf Permission = "Enviar como" Then
            AC = 256
            guid = "sendAs"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            ' Read and write variants share one key and differ only in mask, 16 versus 32, so each
            ' removes only the matching direction.
            AC = 16
            guid = "rest"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            AC = 32
            guid = "rest"
        ElseIf Permission = "Lectura de información general" Then
            AC = 16
            guid = "geninfo"
        ElseIf Permission = "Escritura de información general" Then
            AC = 32
            guid = "geninfo"
        ElseIf Permission = "Lectura de miembros de grupo" Then
            AC = 16
            guid = "membership"
        ElseIf Permission = "Escritura de miembros de grupo" Then
            AC = 32
            guid = "membership"
        ElseIf Permission = "Lectura de información  de Logon" Then
            AC = 16
            guid = "logon"
        ElseIf Permission = "Escritura de información  de Logon" Then
            AC = 32
            guid = "logon"
        ElseIf Permission = "Lectura de información  personal" Then
            AC = 16
            guid = "pers"
        ElseIf Permission = "Escritura de información  personal" Then
            AC = 32
            guid = "pers"
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then
            AC = 16
            guid = "phone"
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then
            AC = 32
            guid = "phone"
        ElseIf Permission = "Lectura de información pública" Then
            AC = 16
            guid = "public"
        ElseIf Permission = "Escritura de información pública" Then
            AC = 32
            guid = "public"
        ElseIf Permission = "Lectura de información de acceso remoto" Then
            AC = 16
            guid = "remote"
        ElseIf Permission = "Escritura de información de acceso remoto" Then
            AC = 32
            guid = "remote"
        ElseIf Permission = "Lectura de información Web" Then
            AC = 16
            guid = "web"
        ElseIf Permission = "Escritura de información Web" Then
            AC = 32
            guid = "web"
        End If

        ' The user object is bound directly by path, with no search.
        objectEntry = New DirectoryServices.DirectoryEntry("LDAP://" & ldapServerName & "/" & logonU)
        objectEntry.Username = adminLogon
        objectEntry.Password = adminPassword
        objectEntry.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        ' The object's security descriptor is read through the ntSecurityDescriptor property and
        ' edited in memory until it is written back and committed.
        Dim temp As ActiveDs.IADsSecurityDescriptor = objectEntry.Properties("ntSecurityDescriptor").Value 'Security descriptor del objeto
        DACL = temp.DiscretionaryAcl
        Ace = CreateObject("AccessControlEntry")
        ' Base ACE types for plain masks; the keyed blocks below replace them when a property or
        ' extended right was chosen.
        If tipo = "Allow" Then
            aceT = 0
        Else
            aceT = 1
        End If
        ' Each block tests one key; since guid holds one value, at most one block sets
        ' objectTypeGuid and switches aceT to 5 or 6. With "vacio" none run and objectTypeGuid
        ' stays unset, which is fine because it is only read when guid is not "vacio".
        If guid = "auth" Then
            objectTypeGuid = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "cPass" Then
            objectTypeGuid = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "recAs" Then
            objectTypeGuid = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "Rpass" Then
            objectTypeGuid = "{00299570-246D-11D0-A768-00AA006E0529}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "sendAs" Then
            objectTypeGuid = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "rest" Then
            objectTypeGuid = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "geninfo" Then
            objectTypeGuid = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "membership" Then
            objectTypeGuid = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "logon" Then
            objectTypeGuid = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "pers" Then
            objectTypeGuid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If

        If guid = "phone" Then
            objectTypeGuid = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "public" Then
            objectTypeGuid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "remote" Then
            objectTypeGuid = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        If guid = "web" Then
            objectTypeGuid = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If
        Dim trustee As String
        trustee = GetTrustee(User)
        Dim quitar As New List(Of Object)
        ' An ACE is removed only when its trustee matches and either the full-control rule or the
        ' mask, type and GUID rule below holds.
        For Each Ace In DACL
            If Ace.trustee = trustee Then
                ' Full control requires the ACE mask to equal 983551 exactly, so an ACE granting
                ' those bits plus or minus any other bit is kept.
                If AC = 983551 Then
                    If Ace.accessMask = AC Then
                        If Ace.AceType = aceT Then
                            quitar.Add(Ace)
                        End If
                    End If
                ElseIf (Ace.accessMask And AC) AndAlso Ace.AceType = aceT Then
                    ' For keyed permissions the ACE's objectType must also equal the chosen GUID
                    ' text, so entries with the same mask for other properties stay.
                    If Not guid = "vacio" Then
                        If Ace.objectType = objectTypeGuid Then
                            quitar.Add(Ace)
                        End If
                    Else
                        quitar.Add(Ace)
                    End If

                End If
            End If
        Next
        For Each Ace In quitar
            DACL.RemoveAce(Ace)
        Next
        ' The descriptor must be put back into the property cache, or CommitChanges would save the
        ' unchanged value.
        temp.DiscretionaryAcl = DACL
        objectEntry.Properties("ntSecurityDescriptor").Value = temp
        Try
            ' Save changes to property
            objectEntry.CommitChanges()
        Catch ex1 As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al usuario " & ex1.Message())
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al quitar el permiso al usuario se viola una restricción " & ex.Message())
        End Try
        ' The searchRoot entry is only created and disposed in this routine; the edit goes through
        ' objectEntry.
        objectEntry.Dispose()
        searchRoot.Dispose()


    End Sub
    ''' <summary>
    ''' Removes the ACEs on a computer object that match one named permission. The matching is the
    ''' same as for users, but here guid holds the GUID text itself, not a key.
    ''' </summary>
    Public Shared Sub RemoveAceFromDaclComputerNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim searchRoot As New DirectoryServices.DirectoryEntry
        searchRoot.Username = adminLogon
        searchRoot.Password = adminPassword
        searchRoot.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim users2 As New List(Of String)
        Dim Ace As Object
        Dim aceT As Object
        Dim guid As String = "vacio"
        Dim objectEntry As DirectoryServices.DirectoryEntry
        Dim objectTypeGuid As String
        Dim AC As Object
        Dim DACL As ActiveDs.AccessControlList

        ' Unlike the user routine, "Control total" must match the whole label exactly here.
        If Permission = "Control total" Then
            AC = 983551
        ElseIf Permission = "Lectura" Then
            AC = 131092
        ElseIf Permission = "Escritura" Then
            AC = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            AC = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            AC = 2
        ElseIf Permission = "Permiso de autenticarse" Then
            AC = 256
            ' The GUID is stored directly, so the later branch only copies it into objectTypeGuid.
            guid = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            AC = 256
            guid = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            AC = 256
            guid = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            AC = 256
            guid = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            AC = 256
            guid = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            AC = 16
            guid = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            AC = 32
            guid = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura validada del DNS Host name" Then
            ' Validated writes use mask 8. One GUID appears with masks 8, 16 and 32, and the mask
            ' alone decides which of those ACEs are removed.
            AC = 8
            guid = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura validada del nombre del servicio principal" Then
            AC = 8
            guid = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"
        ElseIf Permission = "Lectura de atributos del DNS Host name" Then
            AC = 16
            guid = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura de atributos del DNS Host name" Then
            AC = 32
            guid = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Lectura de información  personal" Then
            AC = 16
            guid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            AC = 32
            guid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            AC = 16
            guid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            AC = 32
            guid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        End If

        objectEntry = New DirectoryServices.DirectoryEntry("LDAP://" & ldapServerName & "/" & logonU)
        objectEntry.Username = adminLogon
        objectEntry.Password = adminPassword
        objectEntry.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim temp As ActiveDs.IADsSecurityDescriptor = objectEntry.Properties("ntSecurityDescriptor").Value 'Security descriptor del objeto
        DACL = temp.DiscretionaryAcl
        Ace = CreateObject("AccessControlEntry")
        ' "vacio" means no object type was chosen, so the plain ACE types 0 and 1 apply. Otherwise
        ' the object ACE types 5 and 6 apply and the GUID is matched too.
        If guid = "vacio" Then
            If tipo = "Allow" Then
                aceT = 0
            Else
                aceT = 1
            End If
        Else 'propiedades Extendidas
            objectTypeGuid = guid
            If tipo = "Allow" Then
                aceT = 5
            Else
                aceT = 6
            End If
        End If

        Dim trustee As String
        trustee = GetTrustee(User)
        Dim quitar As New List(Of Object)
        ' Matching follows the same rules as the user routine: exact mask for full control,
        ' otherwise any shared bit plus equal type and, when set, equal GUID.
        For Each Ace In DACL
            If Ace.trustee = trustee Then
                If AC = 983551 Then
                    If Ace.accessMask = AC Then
                        If Ace.AceType = aceT Then
                            quitar.Add(Ace)
                        End If
                    End If
                ElseIf (Ace.accessMask And AC) AndAlso Ace.AceType = aceT Then
                    If Not guid = "vacio" Then
                        If Ace.objectType = objectTypeGuid Then
                            quitar.Add(Ace)
                        End If
                    Else
                        quitar.Add(Ace)
                    End If

                End If
            End If
        Next
        For Each Ace In quitar
            DACL.RemoveAce(Ace)
        Next
        ' The descriptor is written back before the commit for the same reason as in the user
        ' routine.
        temp.DiscretionaryAcl = DACL
        objectEntry.Properties("ntSecurityDescriptor").Value = temp
        Try
            ' Save changes to property
            objectEntry.CommitChanges()
        Catch ex1 As System.UnauthorizedAccessException
            ' Only rights and constraint failures are shown to the user; other exceptions leave
            ' this routine unhandled.
            MsgBox("No se poseen permisos para quitar permisos al equipo " & ex1.Message())
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al quitar el permiso al usuario se viola una restricción " & ex.Message())
        End Try
        objectEntry.Dispose()
        searchRoot.Dispose()


    End Sub
End Class
