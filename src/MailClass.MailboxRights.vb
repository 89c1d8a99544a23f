' Reads and edits Exchange mailbox and directory security descriptors for accounts found by
' sAMAccountName in Active Directory. Each public method searches the directory with the
' administrator credentials from Settings, takes the first result's path, disposes the search
' objects, then binds to that path to reach a security descriptor and walk its DACL.
' RemoveDaclNames strips mailbox-rights entries and writes the result back. ShowAccountAces only
' displays entries from ntSecurityDescriptor. GetAcePermission turns a Spanish permission label
' into one access-mask bit and reports allow and deny matches for a single trustee. Exceptions
' caught around the final read or commit are shown in message boxes instead of being rethrown.
Imports System.DirectoryServices
Imports ActiveDs

Partial Public Class MailClass

    ''' <summary>
    ''' Removes every entry from the user's mailbox-rights DACL whose trustee text does not contain
    ''' "SELF". The test is a substring match, so any trustee whose name contains SELF is also kept.
    ''' Nothing is written to the directory unless CommitChanges succeeds.
    ''' </summary>
    Public Shared Sub RemoveDaclNames(ByVal User As String)
        Dim SD As ActiveDs.SecurityDescriptor
        Dim DACL As ActiveDs.AccessControlList
        Dim ACE As Object

        Dim dirEntry As New DirectoryEntry()
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dirSearch As New DirectorySearcher(dirEntry)

        ' The objectClass=user term limits matches to user objects, and the Subtree scope searches
        ' below the default binding root.
        dirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        dirSearch.SearchScope = SearchScope.Subtree
        Dim srcAllResults As SearchResultCollection = dirSearch.FindAll()
        Dim srcUserPaths As New List(Of String)
        ' Only the first result is used. With no match, Item(0) fails here, outside the Try, so
        ' none of the message boxes below appear.
        Dim deUser As New DirectoryEntry(srcAllResults.Item(0).Path)
        ' The new entry keeps only the path string, so the search objects can be disposed before
        ' deUser is used.
        srcAllResults.Dispose()
        dirSearch.Dispose()
        dirEntry.Dispose()
        ' The credentials are set again because deUser is a separate entry built from a path, and
        ' it does not take them from dirEntry.
        deUser.Username = Settings.adminLogon
        deUser.Password = Settings.adminPassword
        deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' NativeObject exposes the underlying ADSI object, here treated as CDOEXM's
        ' IExchangeMailbox so that MailboxRights can be read and assigned.
        Dim objUser As CDOEXM.IExchangeMailbox = deUser.NativeObject

        SD = objUser.MailboxRights
        DACL = SD.DiscretionaryAcl
        ACE = CreateObject("AccessControlEntry")
        ' Entries are collected first and removed in a second loop. Removing them from DACL inside
        ' the For Each would change the collection while it is being enumerated.
        Dim acesToRemove As New List(Of Object)
        For Each ACE In DACL
            If Not ACE.trustee.contains("SELF") Then
                acesToRemove.Add(ACE)
            End If
        Next
        For Each ACE In acesToRemove
            DACL.RemoveAce(ACE)
        Next

        ' The edited DACL is put back into the descriptor, and the descriptor back into
        ' MailboxRights, before CommitChanges, so the removals are part of what gets written.
        SD.DiscretionaryAcl = DACL
        objUser.MailboxRights = SD
        Try
            ' Only the exception types listed below are reported. Any other failure from
            ' CommitChanges propagates, and Finally still disposes deUser.
            deUser.CommitChanges()
        Catch ex_format As FormatException
            MsgBox("Error de formato al eliminar los permisos sobre " & User & ex_format.Message)
        Catch ex_AccessVio As UnauthorizedAccessException
            MsgBox("Error al eliminar los permisos, No tienes permisos para acceder a este dato " & ex_AccessVio.Message)
        Catch ex_outOfRange As ArgumentOutOfRangeException
            MsgBox("Error al eliminar los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex_outOfRange.Message)
        Catch ex_OperCanc As OperationCanceledException
            MsgBox("Error al eliminar los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex_OperCanc.Message)
        Catch ex_AOE As System.Data.OperationAbortedException
            MsgBox("Error al eliminar los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex_AOE.Message)
        Catch ex_OutOfMemory As OutOfMemoryException
            MsgBox("Error al eliminar los permisos,La memoria está totalmente ocupada " & ex_OutOfMemory.Message)
        Catch ex_FieldAccesss As FieldAccessException
            MsgBox("Error al eliminar los permisos,  acceder a al ubicación física del dato en el large integer " & ex_FieldAccesss.Message)
        Catch ex_md As MissingFieldException
            MsgBox("Error al eliminar los permisos, al acceder a al ubicación física del dato, no existe " & ex_md.Message)
        Finally
            deUser.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows one message box for each ACE in lgUser's ntSecurityDescriptor DACL whose trustee text
    ''' contains "Account", listing its type, object type, mask, flags and inherited object type.
    ''' </summary>
    Public Shared Sub ShowAccountAces(ByVal User As String, ByVal lgUser As String)
        Dim SD As Object
        Dim DACL As Object
        Dim ACE As Object
        Dim dirEntry As New DirectoryEntry()
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dirSearch As New DirectorySearcher(dirEntry)
        ' This filter has no objectClass term, so any object with that sAMAccountName can match,
        ' and the first one found is used.
        dirSearch.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(lgUser) & "))"
        dirSearch.SearchScope = SearchScope.Subtree
        Dim srcAllResults As SearchResultCollection = dirSearch.FindAll()
        Dim nobjReturn(1) As Boolean
        nobjReturn(0) = False
        nobjReturn(1) = False
        Dim srcUserPaths As New List(Of String)
        ' GetObject binds through the ADSI path with the credentials of the running process, not
        ' with the administrator credentials set on the searcher.
        Dim UserEntry As Object = GetObject(srcAllResults.Item(0).Path)
        srcAllResults.Dispose()
        dirSearch.Dispose()
        dirEntry.Dispose()
        SD = UserEntry.Get("ntSecurityDescriptor")
        DACL = SD.DiscretionaryAcl
        For Each ACE In DACL
            If ACE.trustee.contains("Account") Then
                ' The fixed GUID string is appended as literal text after the ACE's objectType; it
                ' is not compared with it.
                MsgBox(ACE.trustee & _
                " type: " & ACE.AceType & _
                " objectType: " & ACE.objectType & "{4C164200-20C0-11D0-A768-00AA006E0529}" & _
                " mask: " & ACE.AccessMask & _
                " ESTE:aceflag:" & ACE.AceFlags & " flag:" & ACE.Flags & " herencia:" & ACE.InheritedObjectType)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns four flags for User's rights on lgUser's mailbox. Index 0 means allowed, 1 means
    ''' denied, 2 means allowed by an inherited entry (AceFlags bit 16), and 3 means denied by one.
    ''' </summary>
    Public Shared Function GetAcePermission(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()
        Dim DACL As Object
        Dim ACE As Object
        Dim dirEntry As New DirectoryEntry()
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dirSearch As New DirectorySearcher(dirEntry)
        ' Only lgUser is looked up in the directory. User is used later, solely to produce the
        ' trustee name that entries are compared against.
        dirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(lgUser) & "))"
        dirSearch.SearchScope = SearchScope.Subtree
        Dim srcAllResults As SearchResultCollection = dirSearch.FindAll()
        Dim nobjReturn(3) As Boolean
        nobjReturn(0) = False
        nobjReturn(1) = False
        nobjReturn(2) = False
        nobjReturn(3) = False
        Dim srcUserPaths As New List(Of String)
        Dim vAcceso_Total As Object
        ' Permission selects one access-mask bit. The first label is matched with Contains and all
        ' the others by exact equality; for example, "Permisos de lectura" gives 131072 (0x20000).
        ' A label that matches none of them leaves vAcceso_Total unset.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            vAcceso_Total = 65536
        Else
            If Permission = "Permisos de lectura" Then
                vAcceso_Total = 131072
            Else
                If Permission = "Permisos de modificación" Then
                    vAcceso_Total = 262144
                Else
                    If Permission = "Tomar posesión" Then
                        vAcceso_Total = 524288
                    Else
                        If Permission = "Acceso total al buzón" Then
                            vAcceso_Total = 1
                        Else
                            If Permission = "Cuenta externa asociada" Then
                                vAcceso_Total = 2
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Dim MasterEntry, MasterSecurityDescriptor As Object
        ' As in ShowAccountAces, this bind uses the process credentials. The Try below covers only
        ' the MailboxRights read, not the search or the bind.
        MasterEntry = GetObject(srcAllResults.Item(0).Path)
        srcAllResults.Dispose()
        dirSearch.Dispose()
        dirEntry.Dispose()
        ' If a listed exception is caught here, MasterSecurityDescriptor is still unset and the
        ' four flags are returned as False.
        Try
            MasterSecurityDescriptor = MasterEntry.MailboxRights
        Catch ex_format As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & User & ex_format.Message)
        Catch ex_AccessVio As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex_AccessVio.Message)
        Catch ex_outOfRange As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex_outOfRange.Message)
        Catch ex_OperCanc As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex_OperCanc.Message)
        Catch ex_AOE As System.Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex_AOE.Message)
        Catch ex_OutOfMemory As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex_OutOfMemory.Message)
        Catch ex_FieldAccesss As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex_FieldAccesss.Message)
        Catch ex_md As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex_md.Message)
        End Try
        If MasterSecurityDescriptor Is Nothing Then
            Return nobjReturn
        End If
        DACL = MasterSecurityDescriptor.DiscretionaryAcl
        ACE = CreateObject("AccessControlEntry")
        ' GetTrustee is called once, and its result is compared against every entry in the loop.
        Dim trusAccountName As String = GetTrustee(User)
        For Each ACE In DACL
            ' Entries whose AceFlags equal exactly 26 (16 + 8 + 2) are skipped. An entry with
            ' flags 16 or 18 is still checked, because this is an equality test, not a bit test.
            If Not ACE.AceFlags = 26 Then
                ' The trustee must equal the GetTrustee result exactly; unlike the other methods,
                ' a substring is not enough.
                If ACE.trustee = trusAccountName Then
                    ' Types 0 and 5 set the allowed flags, types 1 and 6 set the denied flags, and
                    ' any other type is ignored. Flags are only ever set to True, so results build
                    ' up over the whole DACL, and one account can come out both allowed and
                    ' denied.
                    If ACE.AceType = 0 Then
                        ' The mask test is a bitwise And that counts as true when nonzero. For
                        ' example, AccessMask 131073 And 131072 gives 131072, a match, while 65536
                        ' And 131072 gives 0, no match.
                        If ACE.AccessMask And vAcceso_Total Then
                            nobjReturn(0) = True    '''permiso mailbox
                            ' AceFlags bit 16 (0x10) is INHERITED.
                            If (ACE.AceFlags And 16) = 16 Then
                                nobjReturn(2) = True   ''obj perm mailbox
                            End If
                        End If
                    ElseIf ACE.AceType = 1 Then
                        If ACE.AccessMask And vAcceso_Total Then
                            nobjReturn(1) = True    '''permiso mailbox
                            If (ACE.AceFlags And 16) = 16 Then
                                nobjReturn(3) = True
                            End If
                        End If
                    Else

                        If ACE.AceType = 5 Then

                            If ACE.AccessMask And vAcceso_Total Then
                                nobjReturn(0) = True    '''permiso mailbox
                                If (ACE.AceFlags And 16) = 16 Then
                                    nobjReturn(2) = True   ''obj perm mailbox
                                End If
                            End If
                        ElseIf ACE.AceType = 6 Then

                            If ACE.AccessMask And vAcceso_Total Then
                                nobjReturn(1) = True    '''permiso mailbox
                                If (ACE.AceFlags And 16) = 16 Then
                                    nobjReturn(3) = True
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Next
        Return nobjReturn
    End Function
End Class
