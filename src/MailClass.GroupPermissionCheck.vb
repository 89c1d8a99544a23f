' Reports whether a user holds a named permission on an Active Directory object, by reading that
' object's security descriptor over LDAP and scanning its DACL. The Spanish permission name
' chooses an access mask and, for some names, an object-type GUID. Each ACE whose trustee equals
' the user's trustee string is then tested against them. The result is four flags: grant, deny,
' inherited grant and inherited deny. Any matching entry can set a flag and nothing clears one.
Imports System.Data.SqlClient

Partial Public Class MailClass

    ''' <summary>
    ''' User feeds the error messages and GetTrustee, and lgUser is appended after the server name
    ''' to form the LDAP path. Grant and deny flags can both come back True when the DACL holds
    ''' entries of each kind.
    ''' </summary>
    Public Shared Function GetAcePermissionNT(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()
        Dim AcePermision(3) As Boolean 'Declarar array de booleanos para almacenar los resultados
        AcePermision(0) = False 'Permiso Directo Concedido
        AcePermision(1) = False 'Permiso Directo Denegado
        AcePermision(2) = False 'Permiso Heredado Concedido
        AcePermision(3) = False 'Permiso Heredado Denegado
        Dim DACL As Object 'Obtener la lista DACL del objeto de AD
        Dim ace As Object = Nothing 'Obtener elementos ACE de la lista con un "For"
        Dim ntSD As Object = Nothing 'Ace Security Descriptor, contiene la lista DACL
        Dim accessMask As Object = Nothing 'Comprobar el campo "accestype" según el tipo de permiso 
        Dim Permission_List As New List(Of String)
        ' "vacio" is the sentinel for no object type, and it is tested again before matching ACEs.
        Dim objectType As String = "vacio"
        ' Only this name matches by substring; every other name must match exactly. An unlisted
        ' name leaves accessMask as Nothing and objectType as "vacio".
        If Permission.Contains("Control total") Then
            accessMask = &HF01FF
        ElseIf Permission = "Lectura" Then
            accessMask = &H20014
        ElseIf Permission = "Escritura" Then
            accessMask = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            accessMask = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            accessMask = &H2
        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            accessMask = &H8
            objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
        ElseIf Permission = "Enviar como" Then
            accessMask = &H100
            objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Enviar a" Then
            accessMask = &H100
            objectType = "{AB721A55-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            accessMask = &H10
            objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            accessMask = &H20
            objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        End If
        Try
            ' Only the exception types listed below are caught and shown in a message box, and
            ' each leaves ntSD as Nothing. Any other exception propagates to the caller.
            Dim objUser = GetObject("LDAP://" & Settings.ldapServerName & "/" & lgUser)
            ntSD = objUser.Get("ntSecurityDescriptor")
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
        ' When the descriptor could not be read, the caller gets all four flags False, the same as
        ' when no entry matched.
        If ntSD Is Nothing Then
            Return AcePermision
        End If

        DACL = ntSD.DiscretionaryAcl 'Obtener el array (DACL)
        ace = CreateObject("AccessControlEntry") 'Iterar
        ' Trustees are compared as exact strings, so the text from GetTrustee must have the same
        ' form as the ACE trustee field.
        Dim trustee As String = GetTrustee(User)
        For Each ace In DACL
            ' Only entries whose flags equal &H1A exactly are skipped here. Other flag
            ' combinations that include &H10 still pass and set the inherited slots below.
            If (Not ace.AceFlags = &H1A) AndAlso ace.trustee = trustee Then 'Si se ha heredado no lo tenemos en cuenta
                ' An entry carrying exactly &HF01FF counts for every requested permission, not
                ' only for "Control total".
                If ace.AccessMask = &HF01FF Then
                    If ace.AceType = 0 Then
                        AcePermision(0) = True
                        ' The &H10 bit marks an inherited entry. It moves the match into the
                        ' inherited slots as well as the direct ones.
                        If (ace.AceFlags And &H10) = &H10 Then
                            AcePermision(2) = True
                        End If
                    ElseIf ace.AceType = 1 Then
                        AcePermision(1) = True
                        If (ace.AceFlags And &H10) = &H10 Then
                            AcePermision(3) = True
                        End If
                    End If
                ElseIf (Not ace.AccessMask = &H4 AndAlso (ace.AccessMask And accessMask)) Then
                    If objectType = "vacio" Then
                        ' For "Control total", partial masks are ignored, so only the exact-mask
                        ' case above can set its flags.
                        If Not accessMask = &HF01FF Then
                            If ace.AceType = 0 Then
                                AcePermision(0) = True
                                If (ace.AceFlags And &H10) = &H10 Then
                                    AcePermision(2) = True
                                End If
                            ElseIf ace.AceType = 1 Then
                                AcePermision(1) = True
                                If (ace.AceFlags And &H10) = &H10 Then
                                    AcePermision(3) = True
                                End If
                            End If
                        End If
                    Else
                        ' Plain allow and deny entries (types 0 and 1) count on mask overlap
                        ' alone. The object GUID is checked only for types 5 and 6.
                        If ace.AceType = 0 Then
                            AcePermision(0) = True
                            If (ace.AceFlags And &H10) = &H10 Then
                                AcePermision(2) = True
                            End If
                        ElseIf ace.AceType = 1 Then
                            AcePermision(1) = True
                            If (ace.AceFlags And &H10) = &H10 Then
                                AcePermision(3) = True
                            End If
                        ElseIf ace.AceType = 5 And ace.objectType = objectType Then
                            AcePermision(0) = True
                            If (ace.AceFlags And &H10) = &H10 Then
                                AcePermision(2) = True
                            End If
                        ElseIf ace.AceType = 6 And ace.objectType = objectType Then
                            AcePermision(1) = True
                            If (ace.AceFlags And &H10) = &H10 Then
                                AcePermision(3) = True
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Slots 0 and 1 are set for every match, inherited or not. Slots 2 and 3 add the inherited
        ' case, so callers can read direct-only as slot 0 without slot 2.
        Return AcePermision
    End Function

End Class
