' Reads and edits the access-control lists of Active Directory objects so that a mail admin tool
' can check and grant rights. Each method binds with the admin logon and password from Settings.
' It finds its objects by sAMAccountName with a subtree search and uses only the first hit.
' IsAceinDacl checks an Exchange mailbox's rights. managerCanChangeMembershipList and
' SetManagerCanChangeMembershipList read and edit one specific entry on a group's DACL, and they
' must test the same trustee, mask, type and object GUID to stay consistent. Errors while fetching
' descriptors are shown in a message box, and the reading methods then return False.
Imports System.DirectoryServices
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

Partial Public Class MailClass

#Region "Funciones"


#Region "check Permissions"
    ''' <summary>
    ''' Returns True when the mailbox of the account logonU has an ACE for User's trustee whose mask
    ''' shares a bit with the chosen right and whose type matches tipo. User is only turned into a
    ''' trustee string; the mailbox itself is located by logonU.
    ''' </summary>
    Public Shared Function IsAceinDacl(ByVal User As String, logonU As String,
              ByVal Permission As String, ByVal tipo As String) As Boolean
        Dim Acl As ActiveDs.AccessControlList
        Dim mailbox As CDOEXM.IExchangeMailbox
        Dim Ace
        Dim entry As New DirectoryEntry
        Dim tipoAcl
        Dim accessMask
        Dim userADsTrust As String
        ' Binding with these credentials means the search runs as the configured admin, not as the
        ' process user.
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searcher As New DirectorySearcher(entry)
        Dim Resultados As SearchResultCollection
        Dim ResultsEntry As DirectoryEntry
        searcher.Filter = "(&(objectClass=user) (sAMAccountName=" & logonU & "))"
        searcher.SearchScope = SearchScope.Subtree
        Resultados = searcher.FindAll()
        Dim SD As ActiveDs.SecurityDescriptor
        Dim defaultProperties As New List(Of String)
        Dim retorno As Boolean = False
        ' Labels are tested in this order and the first contained one wins. If no label matches,
        ' accessMask stays unset.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DELETE
        ElseIf Permission.Contains("Permisos de lectura") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_READ_CONTROL
        ElseIf Permission.Contains("Permisos de modificación") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_WRITE_DAC
        ElseIf Permission.Contains("Tomar posesión") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_WRITE_OWNER
        ElseIf Permission.Contains("Acceso total al buzón") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_CREATE_CHILD
        ElseIf Permission.Contains("Cuenta externa asociada") Then
            accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_DELETE_CHILD
        End If
        ' Assumes the search found at least one user; only the first match is opened.
        ResultsEntry = New DirectoryEntry(Resultados(0).Path)

        Try
            ' NativeObject is cast to the Exchange mailbox interface, and MailboxRights yields a
            ' security descriptor whose DACL is scanned below. Any caught error leaves Acl as
            ' Nothing.
            mailbox = ResultsEntry.NativeObject
            SD = mailbox.MailboxRights
            Acl = SD.DiscretionaryAcl
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & User & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' The search objects are released here; only the COM Acl is needed after this point.
        Resultados.Dispose()
        ResultsEntry.Dispose()
        searcher.Dispose()
        entry.Dispose()
        ' A failed lookup above ends here with False rather than throwing.
        If Acl Is Nothing Then Return retorno

        Ace = CreateObject("AccessControlEntry")
        ' Any tipo other than exactly "Allow" is treated as deny.
        If tipo = "Allow" Then
            tipoAcl = 0 'ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
        Else
            tipoAcl = 1 ' ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
        End If
        ' GetTrustee must return the same string form that the ACEs store in trustee, or no entry
        ' will ever match.
        userADsTrust = GetTrustee(User)
        For Each Ace In Acl
            If Ace.trustee = userADsTrust Then

                    ' This is a bitwise test, so a single shared bit is enough. For example, an
                    ' ACE mask of 0x30000 matched against a DELETE of 0x10000 gives nonzero and
                    ' passes. The loop does not stop at the first hit.
                    If (Ace.accessMask And accessMask) Then
                        If Ace.AceType = tipoAcl Then
                            retorno = True

                    End If

                End If
            End If
        Next


        Return retorno


    End Function

    Public Shared Function managerCanChangeMembershipList(ByVal manager As String,
                                ByVal Group As String) As Boolean
        Dim Acl As ActiveDs.AccessControlList
        Dim Ace
        Dim entry As New DirectoryEntry
        Dim SearchResultGroup As SearchResultCollection
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searcherGroup As New DirectorySearcher(entry)

        searcherGroup.Filter = "(&(objectClass=group) (sAMAccountName=" & Group & "))"
        searcherGroup.SearchScope = SearchScope.Subtree
        SearchResultGroup = searcherGroup.FindAll()
        Dim Accessor
        ' The group is bound through ADSI GetObject, so Get("ntSecurityDescriptor") below returns
        ' the COM descriptor directly.
        Accessor = GetObject(SearchResultGroup(0).Path)

        Dim Resultados As SearchResultCollection
        Dim ResultsEntry As DirectoryEntry
        Dim SD As ActiveDs.SecurityDescriptor
        Dim defaultProperties As New List(Of String)
        Dim retorno As Boolean = False


        Dim userADs As String
        Dim userArray() As String
        Dim userArray2() As String
        Dim user2 As String

        ' The same searcher is reused with a new filter; the group results from the first search
        ' stay valid until they are disposed.
        searcherGroup.Filter = "(&(objectClass=user) (sAMAccountName=" & manager & "))"
        searcherGroup.SearchScope = SearchScope.Subtree
        Resultados = searcherGroup.FindAll()
        ResultsEntry = New DirectoryEntry(Resultados(0).Path)
        Try
            ' Reading the descriptor can throw; the catches show a message and leave Acl as
            ' Nothing.
            SD = Accessor.Get("ntSecurityDescriptor")
            Acl = SD.DiscretionaryAcl
            Ace = CreateObject("AccessControlEntry")

        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & Group & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' This runs outside the Try, so the manager must have a userPrincipalName that contains
        ' "@" and a dot-separated suffix.
        user2 = ResultsEntry.Properties("userPrincipalName").Value.ToString
        userArray = user2.Split("@")
        userArray2 = userArray(1).Split(".")
        userADs = UCase(userArray2(0)) & "\" & userArray(0)
        SearchResultGroup.Dispose()
        Resultados.Dispose()
        ResultsEntry.Dispose()
        searcherGroup.Dispose()
        entry.Dispose()
        If Acl Is Nothing Then Return retorno

        ' Stays True if any one ACE matches; every entry is still visited.
        For Each Ace In Acl
            If (Ace.trustee = userADs) Then
                If (Ace.accessMask And 32) Then
                    If Ace.AceType = 5 Then
                        If (Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}") Then
                            retorno = True
                        End If
                    End If
                End If
            End If
        Next

        Return retorno


    End Function


    ''' <summary>
    ''' Grants the membership-edit ACE to the manager when tipo is True and removes every matching
    ''' ACE when it is False. The descriptor is then written back to the group.
    ''' </summary>
    Public Shared Sub SetManagerCanChangeMembershipList(ByVal manager As String,
                                ByVal Group As String, tipo As Boolean)
        Dim Acl As ActiveDs.AccessControlList
        Dim Ace
        Dim entry As New DirectoryEntry
        Dim entry2 As DirectoryEntry
        Dim SearchResultGroup As SearchResultCollection
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searcherGroup As New DirectorySearcher(entry)

        searcherGroup.Filter = "(&(objectClass=group) (sAMAccountName=" & Group & "))"
        searcherGroup.SearchScope = SearchScope.Subtree
        SearchResultGroup = searcherGroup.FindAll()
        ' The group is opened as a DirectoryEntry with explicit credentials so that CommitChanges
        ' writes as the admin.
        entry2 = New DirectoryEntry(SearchResultGroup(0).Path)

        entry2.Username = Settings.adminLogon
        entry2.Password = Settings.adminPassword
        entry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Resultados As SearchResultCollection
        Dim ResultsEntry As DirectoryEntry

        Dim defaultProperties As New List(Of String)


        Dim userADs As String
        Dim userArray() As String
        Dim userArray2() As String
        Dim user2 As String
        Dim SD As ActiveDs.IADsSecurityDescriptor
        searcherGroup.Filter = "(&(objectClass=user) (sAMAccountName=" & manager & "))"
        searcherGroup.SearchScope = SearchScope.Subtree
        Resultados = searcherGroup.FindAll()
        ResultsEntry = New DirectoryEntry(Resultados(0).Path)
        Try
            ' Everything from reading the descriptor to committing is inside the Try, so a caught
            ' error skips the write and the group is left unchanged.
            SD = entry2.Properties("ntSecurityDescriptor").Value
            Acl = SD.DiscretionaryAcl
            Ace = CreateObject("AccessControlEntry")
            user2 = ResultsEntry.Properties("userPrincipalName").Value.ToString
            userArray = user2.Split("@")
            userArray2 = userArray(1).Split(".")
            userADs = UCase(userArray2(0)) & "\" & userArray(0)
            If tipo = False Then
                ' Matches are gathered first and removed in a second loop, so the ACL is not
                ' altered while it is being enumerated.
                Dim quitar As New List(Of Object)
                For Each Ace In Acl
                    If (Ace.trustee = userADs) Then
                        If (Ace.accessMask And 32) Then
                            If Ace.AceType = 5 Then
                                If (Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}") Then
                                    quitar.Add(Ace)
                                End If
                            End If
                        End If
                    End If
                Next
                For Each Ace In quitar
                    Acl.RemoveAce(Ace)
                Next
            ElseIf tipo = True Then
                ' Builds the same trustee, mask, type and GUID that managerCanChangeMembershipList
                ' tests, with Flags set to 1. An ACE is added on every call with True, whether or
                ' not a matching one is already present.
                Ace.trustee = userADs
                Ace.accessMask = 32
                Ace.AceType = 5
                Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
                Ace.Flags = 1
                Acl.AddAce(Ace)
            End If
            ' The edited ACL is assigned back onto the descriptor, and the descriptor onto the
            ' property; only CommitChanges sends it to the directory.
            SD.DiscretionaryAcl = Acl
            entry2.Properties("ntSecurityDescriptor").Value = SD
            entry2.CommitChanges()

        Catch ex As FormatException
            MsgBox("Error de formato al añadir los permisos al administrador sobre " & Group & ex.Message)
        Catch ex As UnauthorizedAccessException
            MsgBox("Error al añadir los permisos al administrador, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al añadir los permisos al administrador,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al añadir los permisos al administrador,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al añadir los permisos al administrador,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al añadir los permisos al administrador,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al añadir los permisos al administrador,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al añadir los permisos al administrador, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' Cleanup runs whether or not the Try succeeded, since every exception the code catches is
        ' handled there.
        SearchResultGroup.Dispose()
        Resultados.Dispose()
        ResultsEntry.Dispose()
        entry2.Dispose()
        searcherGroup.Dispose()
        entry.Dispose()

    End Sub


#End Region

#End Region

End Class
