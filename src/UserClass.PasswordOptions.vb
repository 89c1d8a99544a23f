' Manages Active Directory user settings through System.DirectoryServices: an X400 marker kept as
' four bytes in securityProtocol, a list of account names, Allow and Deny rules on the
' change-password extended right, the pwdLastSet value, and the never-expires bit of
' userAccountControl. Methods that take a user name find the account with a subtree search under
' the default root, using the shared adminLogon and adminPassword with Secure Or Delegation
' authentication. Methods that take a DirectoryEntry overwrite that entry's credentials with the
' same values before they read or write. Writes stay in the entry's property cache or security
' descriptor until CommitChanges. Several methods catch chosen exception types and show them in a
' MsgBox instead of rethrowing. Each setter works on the same bytes, bit or rule shape that its
' matching reader checks.
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports WindowsApplication1.Domain
Imports Microsoft.Win32


Partial Public Class UserClass

#Region "pasado a rojo x400"
    ''' <summary>
    ''' Returns True only when securityProtocol holds exactly the bytes 0, 0, 0, 128, the value
    ''' x400downgrad writes. Returns False if no account matches.
    ''' </summary>
    Public Shared Function x400downgraded(ByVal User As String) As Boolean


        ' A DirectoryEntry with no path binds to the root of the current domain, so the subtree
        ' search covers the whole domain.
        Dim de As New DirectoryEntry
        de.Username = adminLogon
        de.Password = adminPassword

        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As New DirectorySearcher(de)
        ' The user name is escaped before it goes into the filter, so characters such as * or (
        ' match literally and do not change the query.
        ds.Filter = ("(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(User) + "))")
        ds.SearchScope = SearchScope.Subtree


        Dim adsUser As Object
        ' Only the first result is used, so if several accounts match, dsearch(0) decides.
        Dim dsearch As SearchResultCollection = ds.FindAll()
        If dsearch.Count = 0 Then
            dsearch.Dispose()
            ds.Dispose()
            de.Dispose()
            Return False
        End If
        ' GetObject returns a late-bound ADSI object for the account's path. The path and the
        ' securityProtocol count are read now because the result collection is disposed right
        ' after.
        adsUser = GetObject(dsearch(0).Path)
        Dim hasProtocol As Boolean = dsearch(0).Properties("securityProtocol").Count > 0
        dsearch.Dispose()
        ds.Dispose()
        de.Dispose()
        ' An account with no securityProtocol value counts as not downgraded.
        If Not hasProtocol Then
            Return False
        End If




        ' If element 3 is Nothing, no branch returns, so the function ends with the Boolean
        ' default False. Example: bytes 0,0,0,128 give True; 0,0,0,0 give False.
        If adsUser.securityProtocol(3) IsNot Nothing Then
            Dim securityProtocol As Object = adsUser.securityProtocol
            ' VB's And does not short-circuit, so all four comparisons run before CBool gives the
            ' result.
            If CBool(securityProtocol(0) = 0 And _
                      securityProtocol(1) = 0 And _
                      securityProtocol(2) = 0 And _
                      securityProtocol(3) = 128) Then

                Return True

            Else

                Return False

            End If
        End If

    End Function

    ''' <summary>
    ''' When downgrade is True, writes the four-byte pattern that x400downgraded checks for. When
    ''' False, clears the attribute so that check fails.
    ''' </summary>
    Public Shared Sub x400downgrad(ByVal User As String, ByVal downgrade As Boolean)


        ' This is the same lookup as x400downgraded: default root, admin credentials, escaped
        ' sAMAccountName and first match only.
        Dim de As New DirectoryEntry
        de.Username = adminLogon
        de.Password = adminPassword

        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As New DirectorySearcher(de)
        ds.Filter = ("(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(User) + "))")
        ds.SearchScope = SearchScope.Subtree


        Dim dsearch As SearchResultCollection = ds.FindAll()
        Dim userEntry As DirectoryEntry
        If dsearch.Count = 0 Then
            dsearch.Dispose()
            ds.Dispose()
            de.Dispose()
            ' An unknown user name returns quietly, with nothing written and no message.
            Return
        End If
        ' A separate entry is opened on the found path with the same credentials and
        ' authentication type, read from de before it is disposed. The search objects can then be
        ' released while userEntry stays open for the write.
        userEntry = New DirectoryEntry(dsearch(0).Path, adminLogon, adminPassword, de.AuthenticationType)
        dsearch.Dispose()
        ds.Dispose()
        de.Dispose()


        If Not downgrade Then
            ' Assigning Nothing clears the attribute in the property cache, and the removal
            ' reaches the directory only at CommitChanges.
            userEntry.Properties("securityProtocol").Value = Nothing

        Else
            ' Dim securityProtocol(3) declares four bytes, indexes 0 to 3.
            Dim securityProtocol(3) As Byte
            Dim i As Integer = 0

            securityProtocol(0) = CByte(i)
            securityProtocol(1) = CByte(i)
            securityProtocol(2) = CByte(i)
            ' 128 lies in the Byte range 0 to 255, so CByte does not overflow. The array ends as
            ' 0,0,0,128, the sequence x400downgraded compares against.
            i = 128
            securityProtocol(3) = CByte(i)


            userEntry.Properties("securityProtocol").Value = securityProtocol


        End If
        ' Only UnauthorizedAccessException is caught; any other failure from CommitChanges reaches
        ' the caller.
        Try
            userEntry.CommitChanges()

        Catch ex As System.UnauthorizedAccessException

            MsgBox("No tienes permisos para establecer la prioridad de X400 " & ex.Message)

        Finally
            ' userEntry is disposed whether the commit succeeds, is refused or throws another
            ' exception.
            userEntry.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Escapes the characters that are special in a filter as hex codes. Backslash is replaced
    ''' first; if it ran later, the backslashes added for *, ( and ) would be escaped again.
    ''' Example: "a*(b" becomes "a\2a\28b". Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscaparFiltroLdap(ByVal valor As String) As String
        If valor Is Nothing Then
            Return valor
        End If
        Return valor.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

#End Region

#Region "GetUserList"
    ''' <summary>
    ''' Returns the sAMAccountName of each object the filter matches, in the order the search yields
    ''' them. An empty search gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetUserList() As IList(Of String)


        Dim de As New DirectoryEntry
        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As New DirectorySearcher(de)
        ds.Filter = ("(&(objectClass=user))")
        ds.SearchScope = SearchScope.Subtree
        ' Setting PageSize makes the searcher fetch results in pages of 1000, so FindAll returns
        ' matches beyond a single server reply.
        ds.PageSize = 1000

        Dim dsearch As SearchResultCollection = ds.FindAll()
        Dim listuser As New List(Of String)
        Dim RESULT As SearchResult
        ' This first instance is replaced on the first pass of the loop. Each per-result entry is
        ' disposed once its name is read.
        Dim DE1 As New DirectoryEntry
        Dim user As String

        If dsearch.Count = 0 Then

        Else

            For Each RESULT In dsearch
                ' Each result is bound to a full DirectoryEntry to read sAMAccountName from it.
                DE1 = RESULT.GetDirectoryEntry
                user = DE1.Properties("sAMAccountName").Value.ToString
                listuser.Add(user)
                DE1.Dispose()
            Next

        End If

        dsearch.Dispose()
        ds.Dispose()
        de.Dispose()
        Return listuser

    End Function

#End Region


    ''' <summary>
    ''' COM view of an ADSI 64-bit value split into two 32-bit halves. The full value is HighPart *
    ''' 2^32 plus LowPart read as unsigned; for example, HighPart 1 and LowPart 5 give 4294967301.
    ''' </summary>
    <ComImport(), Guid("9068270b-0939-11D1-8be1-00c04fd8d503")> _
    Public Interface IADsLargeInteger
        Property HighPart() As Integer

        Property LowPart() As Integer
    End Interface


#Region "deny change password"

    ''' <summary>
    ''' Changes the caller's entry in place: its credentials and its security descriptor are
    ''' replaced.
    ''' </summary>
    Public Shared Sub DenyChangePassword(ByVal user As DirectoryEntry)

        Dim state As Impersonation = New Impersonation()


        ' EndImpersonation runs however the work below ends.
        state.StartImpersonation(adminLogon, userDNSDomain, adminPassword)
        Try

            user.Username = adminLogon
            user.Password = adminPassword

            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation



            Dim CHANGE_PASSWORD_GUID As Guid
            CHANGE_PASSWORD_GUID = New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")
            ' ObjectSecurity returns the security descriptor. Changes to aclSettings stay in
            ' memory until CommitChanges.
            Dim aclSettings As ActiveDirectorySecurity = user.ObjectSecurity
            ' Rules are built for two identities, Everyone (WorldSid) and Self (SelfSid), each as
            ' Allow and as Deny on the extended right named by CHANGE_PASSWORD_GUID.
            Dim everyoneSID As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
            Dim selfSID As New SecurityIdentifier(WellKnownSidType.SelfSid, Nothing)
            Dim allowMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Allow, CHANGE_PASSWORD_GUID)

            Dim denyMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Deny, CHANGE_PASSWORD_GUID)

            Dim allowOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Allow, CHANGE_PASSWORD_GUID)


            Dim denyOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Deny, CHANGE_PASSWORD_GUID)


            ' RemoveAccessRuleSpecific drops only an entry that matches this identity, right, type
            ' and object GUID exactly. Removing the Allow before adding the Deny leaves no
            ' explicit Allow of this shape for the identity.
            aclSettings.RemoveAccessRuleSpecific(allowMeChangeMyPasswordRule)
            aclSettings.AddAccessRule(denyMeChangeMyPasswordRule)

            aclSettings.RemoveAccessRuleSpecific(allowOtherChangeMyPasswordRule)
            aclSettings.AddAccessRule(denyOtherChangeMyPasswordRule)

            ' Only these two exception types are shown to the user; any other failure from
            ' CommitChanges reaches the caller.
            Try
                user.CommitChanges()
            Catch ex As System.UnauthorizedAccessException
                MsgBox("Error al no permitir que el usuario pueda actualizar el password, No posees permisos para realizar esta acción " & ex.Message)
            Catch ex As System.Data.ConstraintException
                MsgBox("Error al no permitir que el usuario pueda actualizar el password, Esta acción infringe una restricción " & ex.Message)
            End Try

        Finally
            state.EndImpersonation()
        End Try

    End Sub

#End Region

#Region "must change pass"

    ''' <summary>
    ''' Overwrites the caller's entry credentials. Unlike DenyChangePassword, this method does not
    ''' impersonate.
    ''' </summary>
    Public Shared Sub MustChangePasswordNextLogon(ByVal de As DirectoryEntry)

        de.Username = adminLogon
        de.Password = adminPassword

        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Set value for password last set.
        de.Properties("pwdLastSet").Value = 0

        Try

            ' Active Directory reads a pwdLastSet of zero as a password that must change at the
            ' next logon. Only the three exception types below are caught; any others reach the
            ' caller.
            de.CommitChanges()

        Catch ex As System.UnauthorizedAccessException

            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, no tiene permisos para hacerlo " & ex.Message)

        Catch ex As System.FormatException

            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, el formato del usuario no es válido " & ex.Message)

        Catch ex As System.ArgumentNullException

            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, el usuario no puede ser nulo " & ex.Message)

        End Try


    End Sub
#End Region

#Region "DontExpirePassword"

    ''' <summary>
    ''' Sets bit &amp;H10000 of userAccountControl and leaves the other bits as they are. Example:
    ''' 512 Or 65536 = 66048; a second call writes the same value again.
    ''' </summary>
    Public Shared Sub DontExpirePassword(ByVal de As DirectoryEntry)

        'On the Account Options list, 
        'click Password never expires. 
        'This prevents the account password from expiring.

        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' CInt(Nothing) is 0, so a missing value is treated as no bits set.
        Dim exp As Integer = CInt(de.Properties("userAccountControl").Value)

        de.Properties("userAccountControl").Value = exp Or &H10000

        Try

            de.CommitChanges()

        Catch ex As System.UnauthorizedAccessException

            MsgBox("Error al establecer que el password del usuario no expire nunca, no tiene permisos para hacerlo " & ex.Message)

        Catch ex As System.FormatException

            MsgBox("Error al establecer que el password del usuario no expire nunca, el formato del usuario no es válido " & ex.Message)

        Catch ex As System.ArgumentNullException

            MsgBox("Error al establecer que el password del usuario no expire nunca, el usuario no puede ser nulo " & ex.Message)

        Catch ex As System.Data.ConstraintException

            MsgBox("Error al establecer que el password del usuario no expire nunca, Esta acción infringe una restricción " & ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Reverses DontExpirePassword: And Not clears only bit &amp;H10000. Example: 66048 And Not
    ''' 65536 = 512, and 512 stays 512.
    ''' </summary>
    Public Shared Sub PasswordExpires(ByVal de As DirectoryEntry)

        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim exp As Integer = CInt(de.Properties("userAccountControl").Value)
        de.Properties("userAccountControl").Value = exp And Not &H10000

        Try
            de.CommitChanges()

        Catch ex As System.UnauthorizedAccessException

            MsgBox("Error al establecer que el password del usuario no expire nunca, no tiene permisos para hacerlo " & ex.Message)

        Catch ex As System.FormatException

            MsgBox("Error al establecer que el password del usuario no expire nunca, el formato del usuario no es válido " & ex.Message)

        Catch ex As System.ArgumentNullException

            MsgBox("Error al establecer que el password del usuario no expire nunca, el usuario no puede ser nulo " & ex.Message)

        Catch ex As System.Data.ConstraintException

            MsgBox("Error al establecer que el password del usuario no expire nunca, Esta acción infringe una restricción " & ex.Message)

        End Try

    End Sub

#End Region

#Region "PasswordNeverExpires"

    ''' <summary>
    ''' Reads the same bit from the cached value and commits nothing. If one of the caught
    ''' exceptions occurs, no Return runs, so the caller gets the default False.
    ''' </summary>
    Public Shared Function PasswordNeverExpires(ByVal de As DirectoryEntry) As Boolean

        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Try
            Dim exp As Integer = CInt(de.Properties("userAccountControl").Value)
            ' A nonzero result of And converts to True. Example: 66048 And 65536 = 65536 gives
            ' True; 512 And 65536 = 0 gives False.
            If (exp And &H10000) Then
                Return True

            Else
                Return False


            End If
        Catch ex As System.AccessViolationException

            MsgBox("No tienes permisos para acceder a la información que dice si el usuario posee una contraseña que va a expirar " & ex.Message)

        Catch ex As OperationCanceledException

            MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

        Catch ex As OperationAbortedException

            MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

        Catch ex As OutOfMemoryException

            MsgBox("La memoria está totalmente ocupada " & ex.Message)

        Catch ex As FieldAccessException

            MsgBox("Error al acceder a al ubicación física del dato " & ex.Message)

        Catch ex As MissingFieldException

            MsgBox("Error al acceder a al ubicación física del dato, no existe " & ex.Message)

        End Try


    End Function

#End Region


#Region "change password denied"
    ''' <summary>
    ''' Returns True if any rule on the object, explicit or inherited, is a Deny whose rights equal
    ''' ExtendedRight and whose object type is the change-password GUID. The rule may belong to any
    ''' identity, not only Everyone or Self. The four rules built below only supply that GUID
    ''' through ObjectType.
    ''' </summary>
    Public Shared Function ChangePasswordDenied(ByVal user As DirectoryEntry) As Boolean

        user.Username = adminLogon
        user.Password = adminPassword

        user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        Dim CHANGE_PASSWORD_GUID As Guid
        CHANGE_PASSWORD_GUID = New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")
        Dim aclSettings As ActiveDirectorySecurity = user.ObjectSecurity
        Dim everyoneSID As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
        Dim selfSID As New SecurityIdentifier(WellKnownSidType.SelfSid, Nothing)
        Dim allowMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
        New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
        AccessControlType.Allow, CHANGE_PASSWORD_GUID)

        Dim denyMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
            New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
            AccessControlType.Deny, CHANGE_PASSWORD_GUID)

        Dim denyOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
            New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
            AccessControlType.Deny, CHANGE_PASSWORD_GUID)


        Dim allowOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
            New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
            AccessControlType.Allow, CHANGE_PASSWORD_GUID)

        Dim itIsDenied As Boolean

        Try
            itIsDenied = False
            ' Identities come back as NTAccount, but the loop never checks them. One match is
            ' enough, and later rules cannot set the flag back.
            For Each regla As ActiveDirectoryAccessRule In aclSettings.GetAccessRules(True, True, GetType(Security.Principal.NTAccount))
                If regla.AccessControlType = AccessControlType.Deny And regla.ActiveDirectoryRights = ActiveDirectoryRights.ExtendedRight And regla.ObjectType = denyOtherChangeMyPasswordRule.ObjectType Then

                    itIsDenied = True

                End If
            Next

            ' If an exception is caught, the function ends without a Return and yields False.
            Return itIsDenied

        Catch ex As System.AccessViolationException

            MsgBox("No tienes permisos para acceder a la información que dice si el usuario puede cambiar el password " & ex.Message)

        Catch ex As OperationCanceledException

            MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

        Catch ex As OperationAbortedException

            MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

        Catch ex As OutOfMemoryException

            MsgBox("La memoria está totalmente ocupada " & ex.Message)

        Catch ex As FieldAccessException

            MsgBox("Error al acceder a al ubicación física del dato " & ex.Message)

        Catch ex As MissingFieldException

            MsgBox("Error al acceder a al ubicación física del dato, no existe " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Mirrors DenyChangePassword: it removes the Deny rules and adds Allow rules for Everyone and
    ''' Self. Afterwards ChangePasswordDenied returns False unless another Deny rule with the same
    ''' object type remains, such as an inherited one.
    ''' </summary>
    Public Shared Sub AllowPasswordDenied(ByVal user As DirectoryEntry)

        Dim state As Impersonation = New Impersonation()

        state.StartImpersonation(adminLogon, userDNSDomain, adminPassword)
        Try

            user.Username = adminLogon

            user.Password = adminPassword


            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim CHANGE_PASSWORD_GUID As Guid
            CHANGE_PASSWORD_GUID = New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")
            Dim aclSettings As ActiveDirectorySecurity = user.ObjectSecurity
            Dim everyoneSID As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
            Dim selfSID As New SecurityIdentifier(WellKnownSidType.SelfSid, Nothing)
            Dim allowMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Allow, CHANGE_PASSWORD_GUID)

            Dim denyMeChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(everyoneSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Deny, CHANGE_PASSWORD_GUID)

            Dim denyOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
               New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
               AccessControlType.Deny, CHANGE_PASSWORD_GUID)


            Dim allowOtherChangeMyPasswordRule As ActiveDirectoryAccessRule = _
                New ActiveDirectoryAccessRule(selfSID, ActiveDirectoryRights.ExtendedRight, _
                AccessControlType.Allow, CHANGE_PASSWORD_GUID)


            ' Each Deny is removed before its Allow is added, so the explicit rules for each
            ' identity do not hold both an exact Deny and an Allow of this shape.
            aclSettings.RemoveAccessRuleSpecific(denyMeChangeMyPasswordRule)
            aclSettings.AddAccessRule(allowMeChangeMyPasswordRule)

            aclSettings.RemoveAccessRuleSpecific(denyOtherChangeMyPasswordRule)
            aclSettings.AddAccessRule(allowOtherChangeMyPasswordRule)

            ' No exception is caught here, so a failed commit reaches the caller after EndImpersonation
            ' has run.
            user.CommitChanges()

        Finally
            state.EndImpersonation()
        End Try

    End Sub
#End Region

End Class
