Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Management

Partial Public Class MailClass

    ''' <summary>
    ''' Returns four flags for whether User holds Permission on the object at distinguished name
    ''' lgUser: (0) allowed, (1) denied, (2) allow is inherited, (3) deny is inherited. Allow and
    ''' deny can both be True when different entries disagree.
    ''' </summary>
    Public Shared Function GetAcePermissionUserNT(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()

        ' permiso and guid are set together by the branches below; a name that matches no branch
        ' leaves permiso unset and guid at "vacio".
        Dim permiso As Object, trustee As String, guid As String

        Dim objUsuario As DirectoryEntry = New DirectoryEntry()
        objUsuario.Username = Settings.adminLogon
        objUsuario.Password = Settings.adminPassword
        objUsuario.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' These are late-bound Objects, so the ADSI members used on them (Get, DiscretionaryAcl)
        ' are resolved only at run time.
        Dim val As Object, rawDacl As Object, objSD As Object

        ' Each flag starts False and is only ever set to True by the loop, so the array comes back
        ' all False when nothing matches or the descriptor cannot be read.
        Dim acePermis(3) As Boolean
        acePermis(0) = False
        acePermis(1) = False
        acePermis(2) = False
        acePermis(3) = False

        Dim aclPropagado As New List(Of String)

        ' "vacio" marks a request with no object GUID; the check inside the loop picks the generic
        ' or the GUID-specific path by comparing against this exact text.
        guid = "vacio"
        ' This is the only test that uses Contains, and it runs first. Any name holding "Control
        ' total" maps to full control, whatever else the name says.
        If Permission.Contains("Control total") Then
            ' These masks are the same values AddAceToDaclUserNT writes for the same names, so a
            ' right added there is recognised here: 983551 is &HF01FF, 131092 is &H20014 and 40 is
            ' &H28.
            permiso = 983551
        ElseIf Permission = "Lectura" Then
            permiso = 131092
        ElseIf Permission = "Escritura" Then
            permiso = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            permiso = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            permiso = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' Control access (&H100) alone does not say which right is meant; the GUID beside it,
            ' the same one the grant routine stores as objectType, narrows it.
            permiso = &H100
            guid = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            permiso = &H100
            guid = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            permiso = &H100
            guid = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            permiso = &H100
            guid = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            permiso = &H100
            guid = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            ' Read property (16) and write property (32) are paired with a property-set GUID, so
            ' the read and write names for one set differ only in the mask.
            permiso = &H10
            guid = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            permiso = &H20
            guid = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Lectura de información general" Then
            permiso = 16
            guid = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
        ElseIf Permission = "Escritura de información general" Then
            permiso = 32
            guid = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
        ElseIf Permission = "Lectura de miembros de grupo" Then
            permiso = 16
            guid = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
        ElseIf Permission = "Escritura de miembros de grupo" Then
            permiso = 32
            guid = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
        ElseIf Permission = "Lectura de información  de Logon" Then
            permiso = 16
            guid = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
        ElseIf Permission = "Escritura de información  de Logon" Then
            permiso = 32
            guid = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
        ElseIf Permission = "Lectura de información  personal" Then
            permiso = 16
            guid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            permiso = 32
            guid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then
            permiso = 16
            guid = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then
            permiso = 32
            guid = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            permiso = 16
            guid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            permiso = 32
            guid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Lectura de información de acceso remoto" Then
            permiso = 16
            guid = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
        ElseIf Permission = "Escritura de información de acceso remoto" Then
            permiso = 32
            guid = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
        ElseIf Permission = "Lectura de información Web" Then
            permiso = 16
            guid = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información Web" Then
            permiso = 32
            guid = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"

        End If
        ' lgUser is appended after the server name, so it must be a distinguished name; this bind
        ' is made by GetObject on the path and not through objUsuario.
        val = GetObject("LDAP://" & Settings.ldapServerName & "/" & lgUser)

        ' Only the listed exception types are caught; each shows a message and leaves objSD as
        ' Nothing, and any other exception reaches the caller.
        Try
            objSD = val.Get("ntSecurityDescriptor")
        Catch ex As System.FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & User & ex.Message)
        Catch ex As System.AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As System.ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As System.OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As System.OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As System.FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As System.MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        ' Reached with Nothing after a caught failure, giving four False flags rather than an
        ' error.
        If objSD Is Nothing Then Return acePermis
        rawDacl = objSD.DiscretionaryAcl
        Dim aceUser As Object = CreateObject("AccessControlEntry")
        ' The ACE Trustee comparison below is an exact string match. GetTrustee must return the
        ' account in the same form that ADSI reports it.
        trustee = GetTrustee(User)

        ' Only an exact value of 26 is skipped; an entry with flags 18 (inherited plus container
        ' inherit) or 2, as AddAceToDaclUserNT writes, still counts for this object.
        For Each aceUser In rawDacl
            ' Flags 26 are inherited, inherit-only and container-inherit. Such an entry applies
            ' only to child objects and not to this object, so it is skipped.
            If Not aceUser.AceFlags = 26 AndAlso aceUser.trustee = trustee Then
                ' An exact mask of 983551 (0xF01FF) counts as full control for any requested
                ' right. AceType 0 means allowed and AceType 1 means denied.
                If aceUser.AccessMask = 983551 Then
                    ' Only plain types 0 and 1 are counted here; an object entry (5 or 6) whose
                    ' mask is exactly 983551 sets no flag in this branch and is not tested
                    ' further.
                    If aceUser.AceType = 0 Then
                        acePermis(0) = True
                        ' Any entry with the inherited flag (16) is marked as inherited, whatever
                        ' its other flags.
                        If (aceUser.AceFlags And 16) = 16 Then
                            acePermis(2) = True
                        End If
                    ElseIf aceUser.AceType = 1 Then
                        acePermis(1) = True
                        If (aceUser.AceFlags And 16) = 16 Then
                            acePermis(3) = True

                        End If
                    End If
                ElseIf Not aceUser.AccessMask = 4 AndAlso (aceUser.AccessMask And permiso) Then
                    ' The And above is bitwise on the masks, so any shared bit qualifies: asking
                    ' for "Lectura" (131092, &H20014) against an entry with mask 16 overlaps at 16
                    ' and counts. An entry whose mask is exactly 4 is never counted here.
                    If guid = "vacio" Then
                        ' A full-control request is met only by an exact 983551 mask handled
                        ' earlier; a partial overlap such as 16 leaves all flags unchanged.
                        If Not permiso = 983551 Then
                            ' Object entries (types 5 and 6) carry a GUID and are ignored for
                            ' these generic requests.
                            If aceUser.AceType = 0 Then
                                acePermis(0) = True
                                If (aceUser.AceFlags And 16) = 16 Then
                                    acePermis(2) = True
                                End If
                            ElseIf aceUser.AceType = 1 Then
                                acePermis(1) = True
                                If (aceUser.AceFlags And 16) = 16 Then
                                    acePermis(3) = True
                                End If
                            End If
                        End If

                    Else
                        ' Plain allow and deny entries (types 0 and 1) carry no object type. They
                        ' count for the GUID-specific right whenever the bits overlap.
                        If aceUser.AceType = 0 Then
                            ' Example: asking for "Lectura de información general" (16) with a
                            ' plain allow entry of mask 131092 shares bit 16, so allowed is set
                            ' even though no property set is named.
                            acePermis(0) = True
                            If (aceUser.AceFlags And 16) = 16 Then
                                acePermis(2) = True
                            End If
                        ElseIf aceUser.AceType = 1 Then
                            acePermis(1) = True
                            If (aceUser.AceFlags And 16) = 16 Then
                                acePermis(3) = True
                            End If
                        ElseIf aceUser.AceType = 5 And aceUser.objectType = guid Then
                            ' Reached only for an allowed-object entry whose objectType string
                            ' equals guid exactly, so braces and letter case must match the form
                            ' ADSI reports.
                            acePermis(0) = True
                            If (aceUser.AceFlags And 16) = 16 Then
                                acePermis(2) = True
                            End If
                        ElseIf aceUser.AceType = 6 And aceUser.objectType = guid Then
                            ' Denied-object counterpart: type 6 with the same exact GUID match
                            ' sets the denied flag and, if inherited, flag (3).
                            acePermis(1) = True
                            If (aceUser.AceFlags And 16) = 16 Then
                                acePermis(3) = True
                            End If
                        End If
                    End If

                End If
            End If
        Next aceUser
        ' No entry clears a flag, so the result does not depend on ACE order: one matching allow
        ' anywhere in the DACL keeps (0) True even if a deny also matches.
        Return acePermis


    End Function

End Class
