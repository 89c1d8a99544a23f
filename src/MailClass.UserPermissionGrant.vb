' Grants or denies one Active Directory permission to a user by adding an access control entry to
' the security descriptor of a target directory object. A Spanish permission label is turned into
' an access mask and, for the more specific labels, into a category tag. That tag later picks an
' objectType GUID and switches the entry to the object-specific ACE type. The descriptor is read
' from ntSecurityDescriptor through ADSI, the entry is appended to its discretionary ACL, and the
' result is written back and committed under the administrator credentials from Settings.
Imports System
Imports System.IO
Imports System.Data.SqlTypes
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.DirectoryServices

Partial Public Class MailClass

    ''' <summary>
    ''' User names the trustee, passed through GetTrustee. logonU is the path appended after the
    ''' LDAP server name to locate the object being modified. Permission must match one of the
    ''' labels below. tipo selects the allow form only when it equals "Allow" exactly; any other
    ''' value, including an empty string, produces the deny form.
    ''' </summary>
    Public Shared Sub AddAceToDaclUserNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim dEntry As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry
        ' Fill-in the credentials of your account with the necesary permissions
        dEntry.Username = Settings.adminLogon
        dEntry.Password = Settings.adminPassword
        dEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim target As DirectoryEntry
        Dim PropertiesToLoad As List(Of String) = New List(Of String)
        ' pAceType stays "vacio" for the labels that set only a mask, so none of the objectType
        ' branches below match and the entry keeps the plain ACE type chosen from tipo.
        Dim pAceType As String = "vacio"

        Dim accessmask As Object

        ' Only this label is matched as a substring, so any text containing "Control total"
        ' selects it. Every other label must match exactly, case and spacing included.
        If Permission.Contains("Control total") Then
            accessmask = &HF01FF
        ElseIf Permission = "Lectura" Then
            accessmask = &H20014
        ElseIf Permission = "Escritura" Then
            accessmask = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            accessmask = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            accessmask = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            accessmask = &H100
            ' Several labels share the mask &H100 and differ only in pAceType. That tag is what
            ' later attaches a different objectType, so the mask alone does not say which right is
            ' granted.
            pAceType = "auth"
        ElseIf Permission = "cambio Password" Then
            accessmask = &H100
            pAceType = "cPass"
        ElseIf Permission = "Recibir como" Then
            accessmask = &H100
            pAceType = "recAs"
        ElseIf Permission = "Reset password" Then
            accessmask = &H100
            pAceType = "Rpass"
        ElseIf Permission = "Enviar como" Then
            accessmask = &H100
            pAceType = "sendAs"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then

            ' The property-set labels come in read and write pairs. Each pair shares a pAceType
            ' tag, and 16 or 32 chooses between reading and writing. For example, "Escritura de
            ' información Web" gives mask 32 with tag "web".
            accessmask = 16
            pAceType = "rest"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then

            accessmask = 32
            pAceType = "rest"
        ElseIf Permission = "Lectura de información general" Then

            accessmask = 16
            pAceType = "geninfo"
        ElseIf Permission = "Escritura de información general" Then

            accessmask = 32
            pAceType = "geninfo"
        ElseIf Permission = "Lectura de miembros de grupo" Then

            accessmask = 16
            pAceType = "membership"
        ElseIf Permission = "Escritura de miembros de grupo" Then

            accessmask = 32
            pAceType = "membership"
        ElseIf Permission = "Lectura de información  de Logon" Then

            accessmask = 16
            pAceType = "logon"
        ElseIf Permission = "Escritura de información  de Logon" Then

            accessmask = 32
            pAceType = "logon"
        ElseIf Permission = "Lectura de información  personal" Then

            accessmask = 16
            pAceType = "pers"
        ElseIf Permission = "Escritura de información  personal" Then

            accessmask = 32
            pAceType = "pers"
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then

            accessmask = 16
            pAceType = "phone"
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then

            accessmask = 32
            pAceType = "phone"
        ElseIf Permission = "Lectura de información pública" Then

            accessmask = 16
            pAceType = "public"
        ElseIf Permission = "Escritura de información pública" Then

            accessmask = 32
            pAceType = "public"
        ElseIf Permission = "Lectura de información de acceso remoto" Then

            accessmask = 16
            pAceType = "remote"
        ElseIf Permission = "Escritura de información de acceso remoto" Then

            accessmask = 32
            pAceType = "remote"
        ElseIf Permission = "Lectura de información Web" Then

            accessmask = 16
            pAceType = "web"
        ElseIf Permission = "Escritura de información Web" Then

            accessmask = 32
            pAceType = "web"
        End If

        ' The target is opened with the same administrator logon and Secure-plus-Delegation
        ' binding as above, so the descriptor can be read and written under that account rather
        ' than the process identity.
        target = New System.DirectoryServices.DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & logonU)

        target.Username = Settings.adminLogon
        target.Password = Settings.adminPassword
        target.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
        Dim targetSDProp As ActiveDs.IADsSecurityDescriptor
        ' The value comes back as an ADSI IADsSecurityDescriptor COM object. Its DiscretionaryAcl
        ' is edited in place and then assigned back before the commit.
        targetSDProp = target.Properties("ntSecurityDescriptor").Value
        Dim targetDacl As ActiveDs.AccessControlList
        targetDacl = targetSDProp.DiscretionaryAcl

        targetDacl = targetSDProp.DiscretionaryAcl
        'THE MOST IMPORTANT PART IS WORKING WITH AN "ACTIVE DIRECTORY SERVICE INTERFACE" OBJECT
        Dim newAce As Object = CreateObject("AccessControlEntry")

        Dim trustee As String = GetTrustee(User)


        newAce.accessMask = accessmask

        ' The plain allow (0) or deny (1) type set here is overwritten by &H5 or &H6 in every
        ' tagged branch below, and is kept only for untagged labels.
        If tipo = "Allow" Then
            newAce.AceType = 0
        Else
            newAce.AceType = 1
        End If

        ' Each tag maps to one fixed objectType GUID and repeats the same allow/deny switch to
        ' object ACE types. Tracing "Escritura de información Web" with tipo "Allow": mask 32, tag
        ' "web", objectType set in the last branch, AceType &H5.
        If pAceType = "auth" Then
            newAce.objectType = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "cPass" Then
            newAce.objectType = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "recAs" Then
            newAce.objectType = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "Rpass" Then
            newAce.objectType = "{00299570-246D-11D0-A768-00AA006E0529}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "sendAs" Then
            newAce.objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "rest" Then
            newAce.objectType = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "geninfo" Then
            newAce.objectType = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "membership" Then
            newAce.objectType = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "logon" Then
            newAce.objectType = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If

        ElseIf pAceType = "pers" Then
            newAce.objectType = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "phone" Then
            newAce.objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "public" Then
            newAce.objectType = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "remote" Then
            newAce.objectType = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        ElseIf pAceType = "web" Then
            newAce.objectType = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                newAce.AceType = &H5
            Else
                newAce.AceType = &H6
            End If
        End If

        ' These flag values are applied to every entry, tagged or not, so a change here affects
        ' all permission labels at once.
        newAce.AceFlags = &H2
        newAce.Flags = &H1
        newAce.Trustee = trustee

        ' The ACL is assigned back into the descriptor, and the descriptor into the property
        ' cache. Without both steps CommitChanges would have nothing new to write.
        targetDacl.AddAce(newAce)
        targetSDProp.DiscretionaryAcl = targetDacl

        target.Properties("ntSecurityDescriptor").Value = targetSDProp

        ' Only a lack of rights and a constraint violation are caught, and both are reported
        ' through a message box with the server text appended. Any other exception leaves the
        ' method without reaching the Dispose calls.
        Try
            target.CommitChanges()
        Catch ex As UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al usuario " & ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al conceder el permiso al usuario se viola una restricción " & ex.Message)
        End Try

        ' Both entries are released here after a commit, whether that commit succeeded or ended in
        ' one of the two handled errors.
        target.Dispose()
        dEntry.Dispose()

    End Sub


End Class
