' Grants or denies one directory permission on an Active Directory object. A Spanish permission
' label is mapped to an access mask and, for some rights, to a GUID that limits the entry to one
' object type. The code then reads the target's ntSecurityDescriptor over LDAP using the admin
' credentials in Settings and builds an ACE for the trustee that GetTrustee returns. It appends
' the ACE to the DACL, writes the descriptor back and commits.
Option Explicit On

Partial Public Class MailClass
    ''' <summary>
    ''' logonU is appended to the server name to form the LDAP path. Any tipo other than exactly
    ''' "Allow", including a different case or an empty string, produces a deny entry.
    ''' </summary>
    Public Shared Sub AddAceToDaclNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        Dim ACE As Object
        Dim permiso As Object
        Dim DACL As ActiveDs.AccessControlList
        Dim deAdmin As New System.DirectoryServices.DirectoryEntry
        deAdmin.Username = Settings.adminLogon
        deAdmin.Password = Settings.adminPassword
        deAdmin.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Dim entryRights As New List(Of String)
        Dim tipoobjeto As String
        Dim de2 As System.DirectoryServices.DirectoryEntry

        ' Only "self", "send as", "send to" and "phone" trigger the object-type blocks below. With
        ' "vacio" or "total", the entry covers the whole object.
        tipoobjeto = "vacio"

        'permisos para cualquier objeto
        If Permission.Contains("Control total") Then
            permiso = 983551
            tipoobjeto = "total"
        ElseIf Permission = "Lectura" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_LIST_CONTENTS + ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_READ_CONTROL + ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_READ_PROP 'correcto
        ElseIf Permission = "Escritura" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_SELF + ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP 'correcto
        ElseIf Permission = "Crear todos los objetos hijo" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_CREATE_CHILD 'correcto
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_DELETE_CHILD 'correcto

        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_SELF
            tipoobjeto = "self"
        ElseIf Permission = "Enviar como" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_CONTROL_ACCESS
            tipoobjeto = "send as"

        ElseIf Permission = "Enviar a" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_CONTROL_ACCESS
            tipoobjeto = "send to"

        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_READ_PROP 'correcto
            tipoobjeto = "phone"

        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            permiso = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP 'correcto
            tipoobjeto = "phone"
        End If

        de2 = New System.DirectoryServices.DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & logonU)

        de2.Username = Settings.adminLogon
        de2.Password = Settings.adminPassword
        de2.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation


        Dim PropValCol As System.DirectoryServices.PropertyValueCollection
        PropValCol = de2.Properties("ntSecurityDescriptor")

        Dim SecurityDescriptor As ActiveDs.IADsSecurityDescriptor
        ' The descriptor is an ADSI COM object. Edits to its DACL change nothing on the server
        ' until the property is reassigned and committed.
        SecurityDescriptor = PropValCol.Value

        DACL = SecurityDescriptor.DiscretionaryAcl

        '  available Property of the IADSAccessControlList interface

        DACL = SecurityDescriptor.DiscretionaryAcl

        'CREA EL ACE
        ACE = CreateObject("AccessControlEntry")

        Dim usertrustee As String = GetTrustee(User)
        ' ACE is late-bound through CreateObject, so these property names are only resolved at run
        ' time.
        ACE.accessMask = permiso

        If tipo = "Allow" Then
            ACE.AceType = 0  'acceso permitido
        Else
            ACE.AceType = 1  'acceso denegado
        End If

        'si es un permiso para otro objeto
        If tipoobjeto = "send as" Then

            ACE.objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                ACE.AceType = 5  'acceso permitido
            Else
                ACE.AceType = 6  'acceso denegado
            End If
        End If

        'si es un permiso para otro objeto
        If tipoobjeto = "send to" Then

            ACE.objectType = "{AB721A55-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                ACE.AceType = 5  'acceso permitido
            Else
                ACE.AceType = 6  'acceso denegado
            End If
        End If

        'si es un permiso para otro objeto
        If tipoobjeto = "phone" Then

            ACE.objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                ACE.AceType = 5  'acceso permitido
            Else
                ACE.AceType = 6  'acceso denegado
            End If
        End If

        'si es un permiso para otro objeto
        If tipoobjeto = "self" Then

            ACE.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
            If tipo = "Allow" Then
                ACE.AceType = 5  'acceso permitido
            Else
                ACE.AceType = 6  'acceso denegado
            End If
        End If

        ACE.AceFlags = 2
        ACE.Flags = 1

        ACE.Trustee = usertrustee
        ' The code does not look for an existing matching entry before adding this one.
        DACL.AddAce((ACE))

        ' Assigning the edited ACL back to the descriptor, and the descriptor back to the
        ' property, is what puts the change into the value that CommitChanges sends.
        SecurityDescriptor.DiscretionaryAcl = DACL

        de2.Properties("ntSecurityDescriptor").Value = SecurityDescriptor

        de2.CommitChanges()

        de2.Dispose()

    End Sub

End Class
