' Reads and writes access-control entries on directory objects through late-bound ADSI objects.
' GetAcePermissionComputerNT reports which allow or deny entries a user holds on an object for a
' named permission. AddAceToDacl appends one entry to the mailbox rights of a user account. Both
' turn a Spanish permission label into an access mask; the reader also turns some labels into an
' object-type GUID string. Both match or set the trustee using the string GetTrustee returns for
' the user, and they use the shared adminLogon, adminPassword and ldapServerName values. Read and
' commit failures of the listed exception types are shown with MsgBox and not rethrown.
Imports System.DirectoryServices
Imports System.Net
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Management

Partial Public Class MailClass

    ''' <summary>
    ''' Reports the explicit rights User holds on the object at lgUser for the named Permission.
    ''' Slot 0 is set by allow entries (types 0 and 5) and slot 1 by deny entries (types 1 and 6).
    ''' Slots 2 and 3 are set alongside them when the entry is inherited (flag 16). An unmatched
    ''' Permission name returns four False values, unless an entry has the full 0xF01FF mask.
    ''' </summary>
    Public Shared Function GetAcePermissionComputerNT(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()


        Dim objDirectoryEntryAUX As New DirectoryEntry
        objDirectoryEntryAUX.Username = adminLogon
        objDirectoryEntryAUX.Password = adminPassword
        objDirectoryEntryAUX.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        'Reseteamos todos los permisos del usuario
        Dim acePermis(3) As Boolean
        acePermis(0) = False
        acePermis(1) = False
        acePermis(2) = False
        acePermis(3) = False

        Dim perm As Object
        Dim permList As New List(Of String)
        Dim objectType As String = "vacio"

        ' A label not listed here leaves perm as Nothing and objectType as "vacio". In the loop
        ' below, "vacio" selects matching on the mask alone, and any other value also allows
        ' object-specific entries to match.
        If (Permission = "Control total") Then
            perm = &HF01FF
        ElseIf Permission = "Lectura" Then
            perm = &H20014
        ElseIf Permission = "Escritura" Then
            perm = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            perm = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            perm = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            perm = &H100
            ' Several labels share one mask, such as &H100 for "Enviar como" and "Recibir como".
            ' Only the GUID string in objectType tells them apart when object-specific entries are
            ' checked.
            objectType = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            perm = &H100
            objectType = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            perm = &H100
            objectType = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            perm = &H100
            objectType = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            perm = &H100
            objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"

            '---------Permisos sobre la cuenta-------
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            perm = &H10
            objectType = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            perm = &H20
            objectType = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura validada del DNS Host name" Then
            perm = &H8

            objectType = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura validada del nombre del servicio principal" Then
            perm = &H8
            objectType = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"
        ElseIf Permission = "Lectura de atributos del DNS Host name" Then
            perm = &H10
            objectType = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura de atributos del DNS Host name" Then
            perm = &H20
            objectType = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Lectura de información  personal" Then
            perm = &H10
            objectType = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            perm = &H20
            objectType = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            perm = &H10
            objectType = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            perm = &H20
            objectType = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"

        End If
        
        Dim objDirectoryEntry = GetObject("LDAP://" + ldapServerName + "/" + lgUser)
        Dim Sec As Object
        ' Each listed exception type shows a message and falls through with Sec still Nothing, so
        ' the check after the Try returns four False values. Any other exception type propagates
        ' to the caller.
        Try
            Sec = objDirectoryEntry.Get("ntSecurityDescriptor")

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
        If Sec Is Nothing Then Return acePermis

        Dim Dacl = Sec.DiscretionaryAcl
        Dim Ace As Object = CreateObject("AccessControlEntry")
        ' Trustees are matched by exact string equality with Ace.trustee, so GetTrustee must
        ' return the same form the descriptor reports.
        Dim truste As String = GetTrustee(User)
        For Each Ace In Dacl
            ' An entry whose flags are exactly 26 is skipped entirely. An entry with flags of only
            ' 16 (26 is 16+8+2) is still counted and marked inherited below.
            If Not Ace.AceFlags = 26 AndAlso Ace.trustee = truste Then 'Este if es para quitar los permisos heredados
                ' An entry with the full mask counts for every Permission label, object-specific
                ' or not, but only if it is of type 0 or 1.
                If Ace.AccessMask = &HF01FF Then
                    If Ace.AceType = 0 Then
                        acePermis(0) = True
                        If (Ace.AceFlags And 16) = 16 Then
                            acePermis(2) = True
                        End If
                    ElseIf Ace.AceType = 1 Then
                        acePermis(1) = True
                        If (Ace.AceFlags And 16) = 16 Then
                            acePermis(3) = True
                        End If
                    End If

                Else
                    ' The mask test passes when the entry shares any bit with perm. For example,
                    ' "Lectura" (&H20014) matches an entry with mask &H10, because &H20014 And
                    ' &H10 is &H10. An entry whose mask is exactly 4 never counts through this
                    ' branch.
                    If Not Ace.AccessMask = 4 AndAlso (Ace.AccessMask And perm) Then
                        If objectType = "vacio" Then
                            ' For "Control total", a partial overlap with &HF01FF is ignored. Only
                            ' an entry carrying the full mask, handled above, sets the slots. An
                            ' entry with mask &H20000 therefore leaves all four False.
                            If Not perm = &HF01FF Then
                                If Ace.AceType = 0 Then
                                    acePermis(0) = True
                                    If (Ace.AceFlags And 16) = 16 Then
                                        acePermis(2) = True
                                    End If
                                ElseIf Ace.AceType = 1 Then
                                    acePermis(1) = True
                                    If (Ace.AceFlags And 16) = 16 Then
                                        acePermis(3) = True
                                    End If
                                End If
                            End If
                        Else
                            ' For labels with an object type, plain allow or deny entries match on
                            ' the mask alone. Object-specific entries (types 5 and 6) must also
                            ' carry exactly the objectType string, including its braces and letter
                            ' case.
                            If Ace.AceType = 0 Then
                                acePermis(0) = True
                                If (Ace.AceFlags And 16) = 16 Then
                                    acePermis(2) = True
                                End If
                            ElseIf Ace.AceType = 1 Then
                                acePermis(1) = True
                                If (Ace.AceFlags And 16) = 16 Then
                                    acePermis(3) = True
                                End If

                            ElseIf Ace.AceType = 5 And Ace.objectType = objectType Then
                                acePermis(0) = True
                                If (Ace.AceFlags And 16) = 16 Then
                                    acePermis(2) = True
                                End If
                            ElseIf Ace.AceType = 6 And Ace.objectType = objectType Then
                                acePermis(1) = True
                                If (Ace.AceFlags And 16) = 16 Then
                                    acePermis(3) = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If


        Next
        ' Slots are only ever set and never cleared, so matches from several entries combine. One
        ' matching allow entry and one matching deny entry return True in both slot 0 and slot 1.
        Return acePermis

    End Function


    ''' <summary>
    ''' Appends one allow or deny entry for User to the mailbox rights of the account whose
    ''' sAMAccountName is logonU, then commits the change with the admin credentials.
    ''' </summary>
    Public Shared Sub AddAceToDacl(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim objDirectoryEntryAUX As New DirectoryEntry
        objDirectoryEntryAUX.Username = adminLogon
        objDirectoryEntryAUX.Password = adminPassword
        objDirectoryEntryAUX.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim objUserPrincipalSearcher As New DirectorySearcher(objDirectoryEntryAUX)
        Dim objDirectoryEntry As DirectoryEntry
        ' The logon name is escaped before it goes into the filter, so filter characters in logonU
        ' cannot change the query. The subtree scope searches below the searcher's root.
        objUserPrincipalSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(logonU) + "))"
        objUserPrincipalSearcher.SearchScope = SearchScope.Subtree
        Dim objUserPrincipalSearchResultCollection As SearchResultCollection
        objUserPrincipalSearchResultCollection = objUserPrincipalSearcher.FindAll

        Dim perm As Object
        Dim permList As New List(Of String)
        ' The first label is matched with Contains, so any text that includes it selects &H10000.
        ' All other labels must match exactly, and an unlisted label leaves perm unset.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            perm = &H10000
        ElseIf Permission = "Permisos de lectura" Then
            perm = &H20000
        ElseIf Permission = "Permisos de modificación" Then
            perm = &H40000
        ElseIf Permission = "Tomar posesión" Then
            perm = &H80000
        ElseIf Permission = "Acceso total al buzón" Then
            perm = &H1
        ElseIf Permission = "Cuenta externa asociada" Then
            perm = &H2
        End If

        Try
            ' Only the first match is used. If the search finds nothing, indexing at 0 throws; the
            ' Finally block still disposes the result collection before the exception leaves the
            ' method.
            objDirectoryEntry = New DirectoryEntry(objUserPrincipalSearchResultCollection(0).Path)
        Finally
            objUserPrincipalSearchResultCollection.Dispose()
        End Try
        ' The entry built from the search path gets the admin credentials set again, because the
        ' later read and write of its mailbox rights go through this entry.
        objDirectoryEntry.Username = adminLogon
        objDirectoryEntry.Password = adminPassword
        objDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim obmail As CDOEXM.IExchangeMailbox
        ' The entry's native ADSI object is cast to the CDOEXM mailbox interface. That interface
        ' exposes MailboxRights as a security descriptor.
        obmail = objDirectoryEntry.NativeObject

        Dim SecurityDescriptor As ActiveDs.SecurityDescriptor

        SecurityDescriptor = obmail.MailboxRights
        Dim DiscretionaryAcl As ActiveDs.AccessControlList
        DiscretionaryAcl = SecurityDescriptor.DiscretionaryAcl

        Dim Ace As Object = CreateObject("AccessControlEntry")
        Dim truste As String = GetTrustee(User)

        Ace.accessMask = perm

        ' Any tipo other than exactly "Allow" produces type 1, which is the deny type the reader
        ' checks for.
        If tipo = "Allow" Then
            Ace.AceType = 0
        Else
            Ace.AceType = 1
        End If

        Ace.AceFlags = 2

        Ace.Flags = 1
        Ace.Trustee = truste
        ' The new entry travels up one level at a time: into the ACL, the ACL into the descriptor,
        ' and the descriptor into MailboxRights. CommitChanges then writes the entry to the
        ' directory.
        DiscretionaryAcl.AddAce(Ace)
        SecurityDescriptor.DiscretionaryAcl = DiscretionaryAcl
        obmail.MailboxRights = SecurityDescriptor

        ' Only these two exception types are turned into messages. Any other commit failure
        ' propagates to the caller.
        Try
            objDirectoryEntry.CommitChanges()
        Catch ex As UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al buzón " & ex.Message)
        Catch ex As ConstraintException
            MsgBox("Error, Al conceder el permiso al buzón se viola una restricción " & ex.Message)
        End Try

    End Sub

End Class
