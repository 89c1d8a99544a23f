' Edits the access control lists that decide who may act on directory objects and on Exchange
' mailboxes, using ADSI security descriptor and ACE COM objects under the administrator
' credentials from settings. Each editing method follows the same path: bind a DirectoryEntry to
' the object (by DN path or by a sAMAccountName search), read its security descriptor
' (ntSecurityDescriptor, or mailbox rights for mailboxes), turn a Spanish permission label into an
' access mask and ACE type, add, change or remove entries, then put the descriptor back and
' commit. GetTrustee gives the DOMAIN\account form that the add and remove methods write into or
' compare with an ACE's Trustee, so adding and removing must use the same name. Values are escaped
' before they enter LDAP search filters.
Imports System.DirectoryServices
Imports System.Collections.Generic
Imports System.IO


Partial Public Class MailClass

    ''' <summary>
    ''' Agrega un permiso DACL a un objeto de usuario
    ''' </summary>
    ''' <param name="User">Usuario que recibe el permiso</param>
    ''' <param name="logonU">objeto al cual se le asignara el permiso</param>
    ''' <param name="Permission">Permiso asignado</param>
    ''' <param name="tipo">Allow: concede el permiso, Deny niega el permiso al un objeto de usuario</param>
    ''' <remarks>Más que nada pensado para asignarse permisos en su propio obj. tales como: cambio Pass, enviar como</remarks>
    Shared Sub AddAceToDaclComputerNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        ' Binds to the object by path, so logonU must be a distinguished name under the configured
        ' LDAP server, not an account name. The label in Permission picks an access mask and, for
        ' extended or property rights, also an objectType GUID held in objeto. The new entry is
        ' appended to the object's ntSecurityDescriptor DACL. Only unauthorized-access and
        ' constraint errors from the commit are shown to the user; any other exception reaches the
        ' caller.
        Dim Ace
        Dim Dacl As ActiveDs.AccessControlList
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim DE As DirectoryEntry
        Dim listaP As New List(Of String)
        ' "vacio" marks that no object type was chosen; it stays when a label sets only a mask,
        ' and that later selects the plain ACE types 0 and 1 instead of the object types 5 and 6.
        Dim objeto As String = "vacio"

        Dim access
        ' Labels are compared exactly, accents and double spaces included, so a label that matches
        ' none leaves access unset.
        If Permission = "Control total" Then
            access = &HF01FF
        ElseIf Permission = "Lectura" Then
            access = &H20014
        ElseIf Permission = "Escritura" Then
            access = &H28

        ElseIf Permission = "Crear todos los objetos hijo" Then
            access = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            access = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' From here each label pairs a mask with an objectType GUID; one GUID can appear with
            ' different masks, for example &H10 for reading and &H20 for writing the same property
            ' set.
            access = &H100
            objeto = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            access = &H100
            objeto = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            access = &H100
            objeto = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            access = &H100
            objeto = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            access = &H100
            objeto = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"

        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            access = &H10
            objeto = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            access = &H20
            objeto = "{4C164200-20C0-11D0-A768-00AA006E0529}"

        ElseIf Permission = "Escritura validada del DNS Host name" Then
            access = &H8
            objeto = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura validada del nombre del servicio principal" Then
            access = &H8
            objeto = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"

        ElseIf Permission = "Lectura de atributos del DNS Host name" Then
            access = &H10
            objeto = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura de atributos del DNS Host name" Then
            access = &H20
            objeto = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"

        ElseIf Permission = "Lectura de información  personal" Then
            access = &H10
            objeto = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            access = &H20
            objeto = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            access = &H10
            objeto = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            access = &H20
            objeto = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        End If

        ' The path is a plain concatenation, so logonU is used as given, with no search or
        ' escaping.
        DE = New DirectoryEntry("LDAP://" + WindowsApplication1.Settings.ldapServerName + "/" + logonU)
        ' Each entry carries the administrator account and password from settings, with a secure
        ' (authenticated) bind.
        DE.Username = WindowsApplication1.Settings.adminLogon
        DE.Password = WindowsApplication1.Settings.adminPassword
        DE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' The descriptor read through Properties is the ADSI COM object; it is edited in place and
        ' assigned back before the commit.
        Dim Secure As ActiveDs.IADsSecurityDescriptor = DE.Properties("ntSecurityDescriptor").Value
        Dacl = Secure.DiscretionaryAcl

        Dacl = CType(Secure.DiscretionaryAcl, ActiveDs.AccessControlList)

        ' CreateObject late-binds the ADSI AccessControlEntry class, so Ace is untyped and its
        ' members are resolved at run time.
        Ace = CreateObject("AccessControlEntry")
        Dim trust As String
        trust = GetTrustee(User)

        Ace.accessMask = access
        Ace.AceFlags = 2   'DE PROPAGACIÓN
        ' Flags = 1 marks the objectType member as present; it is set in both branches below.
        Ace.Flags = 1
        ' Worked cases: "Enviar como" with tipo "Allow" has objeto set, so objectType gets its
        ' GUID and AceType is 5; "Escritura" with "Deny" keeps "vacio" and gives AceType 1 with
        ' mask &H28. Any tipo other than the exact string "Allow" is treated as deny.
        If objeto = "vacio" Then
            If tipo = "Allow" Then
                Ace.AceType = 0
            Else
                Ace.AceType = 1
            End If
        Else
            Ace.objectType = objeto
            If tipo = "Allow" Then
                Ace.AceType = 5
            Else
                Ace.AceType = 6
            End If
        End If



        Ace.Trustee = trust
        ' AddAce appends without checking for an equal entry, so two calls with the same arguments
        ' leave two identical entries.
        Dacl.AddAce(Ace)

        ' The DACL goes back into the descriptor and the descriptor back into the property cache,
        ' because CommitChanges writes only what that cache holds.
        Secure.DiscretionaryAcl = Dacl
        DE.Properties("ntSecurityDescriptor").Value = Secure
        Try
            DE.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al equipo " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al conceder el permiso al usuario se viola una restricción " + ex.Message)
        End Try
        DE.Dispose()
        objRoot.Dispose()
    End Sub

    ''' <summary>
    ''' Concede o niega un permiso a un buzón de Exchange 2010
    ''' </summary>
    ''' <param name="User">Usuario que recibe el permiso</param>
    ''' <param name="Permission">El permiso a asignar o negar</param>
    ''' <param name="Allow">True.- Permite el Permiso, False.- El objeto de usuario "User", tiene denegado el permiso</param>
    ''' <remarks>Se basa en muchas propiedades de CDOEXM dado que no hay buena documentación de MS</remarks>
    Shared Sub SetAcePermission(ByVal User As String, ByVal Permission As String, ByVal Allow As Boolean)
        ' Works on Exchange mailbox rights rather than ntSecurityDescriptor: the account is found
        ' by sAMAccountName, its CDOEXM mailbox interface yields the mailbox descriptor, and the
        ' right is merged into existing entries or added as a new one. Both the mailbox searched
        ' and the trustee written come from User. No exception is caught here.
        Dim Ace
        Dim Dacl As ActiveDs.AccessControlList
        ' Created without a path, so the searcher starts from the default domain of the directory.
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim DE As DirectoryEntry
        Dim Search As New DirectorySearcher(objRoot)
        ' Example: User "ventas01" gives (&(objectClass=user) (sAMAccountName=ventas01)); escaping
        ' stops characters such as * or ( from changing the filter.
        Search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(User) + "))"
        Search.SearchScope = SearchScope.Subtree
        Dim ResultPtrc As SearchResultCollection = Search.FindAll
        Dim stringAC(1) As Boolean
        stringAC(0) = False
        stringAC(1) = False
        Dim listaP As New List(Of String)

        Dim access
        ' These masks are mailbox rights; labels match exactly, and one that matches none leaves
        ' access as Nothing, so no new entry is created below.
        If Permission = "Borrado de la memoria del buzón" Then
            access = &H10000
        ElseIf Permission = "Permisos de lectura" Then
            access = &H20000
        ElseIf Permission = "Permisos de modificación" Then
            access = &H40000
        ElseIf Permission = "Tomar posesión" Then
            access = &H80000
        ElseIf Permission = "Acceso total al buzón" Then
            access = &H1
        ElseIf Permission = "Cuenta externa asociada" Then
            access = &H2
        End If

        ' Only the first result is used; the collection is disposed once its path has been taken.
        DE = New DirectoryEntry(ResultPtrc.Item(0).Path) 'my new object directory base DN 
        ResultPtrc.Dispose()

        DE.Username = WindowsApplication1.Settings.adminLogon
        DE.Password = WindowsApplication1.Settings.adminPassword
        DE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Get back the cdoexm extensions from the AD user entry object
        Dim ExchangeInfo As CDOEXM.IExchangeMailbox = DE.NativeObject

        ' MailboxRights returns the mailbox descriptor; it has to be assigned back to
        ' MailboxRights before CommitChanges for the change to be stored.
        Dim Secure As ActiveDs.SecurityDescriptor = ExchangeInfo.MailboxRights
        Dacl = Secure.DiscretionaryAcl()
        Ace = CreateObject("AccessControlEntry")

        Dim trust As String = GetTrustee(User)
        Dim type
        ' Allow maps to ACE type 0 and deny to type 1; only entries of the same type are merged,
        ' so granting never alters a deny entry.
        If Allow Then
            type = 0
        Else
            type = 1
        End If
        Dim encontrado As Boolean = False

        ' Entries of the same type for the trustee get the right added to their mask; when there
        ' is none, a new entry is added.
        For Each Ace In Dacl
            ' The trustee is matched exactly, as in the removal methods.
            If Ace.trustee = trust Then
                If Ace.AceType = type Then
                    ' Worked merge: an allow entry with mask &H20000 for the trustee, granting
                    ' "Acceso total al buzón" (&H1), becomes &H20001 and no entry is added. Every
                    ' matching entry gets the bit, not only the first.
                    Ace.AccessMask = Ace.AccessMask Or access
                    encontrado = True
                End If
            End If
        Next
        If Not encontrado AndAlso access IsNot Nothing Then
            Ace = CreateObject("AccessControlEntry")
            Ace.Trustee = trust
            Ace.AccessMask = access
            Ace.AceType = type
            Ace.AceFlags = 2
            Ace.Flags = 1
            Dacl.AddAce(Ace)
        End If
        ' Same write-back order as the other methods: DACL into descriptor, descriptor into
        ' MailboxRights, then commit.
        Secure.DiscretionaryAcl = Dacl  'reasignamos los permisos, del buzon, del usuario
        ExchangeInfo.MailboxRights = Secure
        DE.CommitChanges()  'aplicar cambios
        DE.Dispose()
        Search.Dispose()
        objRoot.Dispose()


    End Sub

    ''' <summary>
    ''' Quita el permiso denegado o concedido a un buzón
    ''' </summary>
    ''' <param name="User">Usuario que recibe el permiso</param>
    ''' <param name="logonU">objeto al cual se le quita el permiso</param>
    ''' <param name="Permission">El permiso a quitar</param>
    ''' <param name="tipo">Allow: permitido, Deny: denegado</param>
    Shared Sub RemoveAceFromDacl(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        ' Undoes SetAcePermission on a mailbox: logonU names the mailbox account, searched by
        ' sAMAccountName among users, and User the trustee whose rights are taken away. tipo
        ' "Allow" targets allow entries (type 0); any other value targets deny entries (type 1).
        Dim Ace
        Dim Dacl As ActiveDs.AccessControlList
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim DE As DirectoryEntry
        Dim Search As New DirectorySearcher(objRoot)
        Search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscaparFiltroLdap(logonU) + "))"
        Search.SearchScope = SearchScope.Subtree
        Dim ResultPtrc As SearchResultCollection = Search.FindAll
        Dim listaP As New List(Of String)

        Dim access
        ' The first label is matched as a substring, so a longer text containing it still selects
        ' &H10000; the others must match exactly.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            access = &H10000
        ElseIf Permission = "Permisos de lectura" Then
            access = &H20000
        ElseIf Permission = "Permisos de modificación" Then
            access = &H40000
        ElseIf Permission = "Tomar posesión" Then
            access = &H80000
        ElseIf Permission = "Acceso total al buzón" Then
            access = &H1
        ElseIf Permission = "Cuenta externa asociada" Then
            access = &H2
        End If

        DE = New DirectoryEntry(ResultPtrc.Item(0).Path) 'my new object directory base DN 
        ResultPtrc.Dispose()
        DE.Username = WindowsApplication1.Settings.adminLogon
        DE.Password = WindowsApplication1.Settings.adminPassword
        DE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Get back the cdoexm extensions from the AD user entry object
        Dim ExchangeInfo As CDOEXM.IExchangeMailbox = DE.NativeObject

        Dim Secure As ActiveDs.SecurityDescriptor = ExchangeInfo.MailboxRights
        Dacl = Secure.DiscretionaryAcl()
        Ace = CreateObject("AccessControlEntry")

        Dim type
        If tipo = "Allow" Then
            type = 0
        Else
            type = 1
        End If

        Dim trustee As String = GetTrustee(User)
        ' Entries are collected first and removed in a second loop, so the ACL is not changed
        ' while it is being enumerated.
        Dim quitar As New List(Of Object)
        For Each Ace In Dacl
            If Ace.trustee = trustee Then
                ' Any overlap of bits selects the entry; only the requested bits are cleared, and
                ' the entry is removed when no bits remain.
                If Ace.accessMask And access Then
                    If Ace.AceType = type Then
                        ' Worked case: an allow entry with mask &H30000, removing "Permisos de
                        ' lectura" (&H20000): the overlap is nonzero and &H10000 remains, so the
                        ' mask becomes &H10000 and the entry stays; an entry with mask &H20000
                        ' alone is removed.
                        If (Ace.accessMask And Not access) = 0 Then
                            quitar.Add(Ace)
                        Else
                            Ace.accessMask = Ace.accessMask And Not access
                        End If
                    End If
                End If
            End If
        Next
        For Each Ace In quitar
            Dacl.RemoveAce(Ace)
        Next

        ' The DACL goes back into the descriptor and the descriptor into MailboxRights before the
        ' commit.
        Secure.DiscretionaryAcl = Dacl  'reasignamos los permisos, del buzon, del usuario
        ExchangeInfo.MailboxRights = Secure
        Try
            DE.CommitChanges()  'aplicar cambios
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al buzón " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al quitar el permiso al usuario se viola una buzón " + ex.Message)
        End Try
        DE.Dispose()
        Search.Dispose()
        objRoot.Dispose()
    End Sub
    Shared Sub RemoveAceFromDaclNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        ' Removes entries from an object's ntSecurityDescriptor DACL, bound by DN path as in
        ' AddAceToDaclComputerNT; unlike the mailbox removal it deletes whole matching entries
        ' rather than clearing bits. No exception from the commit is caught here.
        Dim Ace
        Dim Dacl As ActiveDs.AccessControlList
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim DE As DirectoryEntry
        Dim listaP As New List(Of String)
        Dim objeto As String = "vacio"
        Dim objectTypeGuid As String = "vacio"
        Dim access
        ' "Control total" is matched as a substring and the other labels exactly; objeto holds a
        ' short label here that is turned into a GUID further down.
        If Permission.Contains("Control total") Then
            access = &HF01FF
        ElseIf Permission = "Lectura" Then
            access = &H20014
        ElseIf Permission = "Escritura" Then
            access = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            access = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            access = &H2

        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            access = &H8
            objeto = "self"
        ElseIf Permission = "Enviar como" Then
            access = &H100
            objeto = "send as"
        ElseIf Permission = "Enviar a" Then
            access = &H100
            objeto = "send to"
        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            access = &H10
            objeto = "phone"
        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            access = &H20
            objeto = "phone"
        End If

        DE = New DirectoryEntry("LDAP://" + WindowsApplication1.Settings.ldapServerName + "/" + logonU)
        DE.Username = WindowsApplication1.Settings.adminLogon
        DE.Password = WindowsApplication1.Settings.adminPassword
        DE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Secure As ActiveDs.IADsSecurityDescriptor = DE.Properties("ntSecurityDescriptor").Value
        Dacl = CType(Secure.DiscretionaryAcl, ActiveDs.AccessControlList)

        Ace = CreateObject("AccessControlEntry")
        ' type starts as 0 or 1 and becomes 5 or 6 when one of the blocks below sets
        ' objectTypeGuid.
        Dim type
        If tipo = "Allow" Then
            type = 0
        Else
            type = 1
        End If

        ' The objeto label selects the object types 5 and 6 and the objectType GUID that
        ' AddAceToDaclNT writes for that right, so an entry of another extended right is kept.
        If objeto = "send as" Then
            objectTypeGuid = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                type = 5
            Else
                type = 6
            End If
        End If

        If objeto = "send to" Then
            objectTypeGuid = "{AB721A55-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                type = 5
            Else
                type = 6
            End If
        End If

        If objeto = "phone" Then
            objectTypeGuid = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then
                type = 5
            Else
                type = 6
            End If
        End If

        If objeto = "self" Then
            objectTypeGuid = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
            If tipo = "Allow" Then
                type = 5
            Else
                type = 6
            End If
        End If

        Dim trust As String
        trust = GetTrustee(User)
        Dim quitar As New List(Of Object)
        For Each Ace In Dacl
            If Ace.trustee = trust Then
                ' 983551 is &HF01FF, the "Control total" mask, and only an entry with exactly that
                ' mask is removed. Other masks remove any entry whose bits overlap: "Lectura"
                ' (&H20014) removes an entry with mask &H10, since both have bit &H10.
                If access = 983551 Then
                    If Ace.accessMask = access Then
                        If Ace.AceType = type Then
                            quitar.Add(Ace)
                        End If
                    End If
                Else
                    If Ace.accessMask And access Then
                        ' While objectTypeGuid is still "vacio" the objectType is not compared, so
                        ' plain removals match on trustee, overlapping mask and type alone.
                        If Ace.AceType = type AndAlso (objectTypeGuid = "vacio" OrElse Ace.objectType = objectTypeGuid) Then
                            quitar.Add(Ace)
                        End If
                    End If
                End If
            End If
        Next
        ' Removal happens after the scan so the list is not modified while being enumerated.
        For Each Ace In quitar
            Dacl.RemoveAce(Ace)
        Next
        ' Descriptor is written back to the property cache so CommitChanges saves the shortened
        ' DACL.
        Secure.DiscretionaryAcl = Dacl
        DE.Properties("ntSecurityDescriptor").Value = Secure
        DE.CommitChanges()
        DE.Dispose()
        objRoot.Dispose()
    End Sub

    ''' <summary>
    ''' Quita un permiso DACL de un objeto de usuario
    ''' </summary>
    ''' <param name="User">Permis denegado o permitido a "User"</param>
    Shared Sub RemoveAces(ByVal User As String, ByVal logonU As String)
        ' Deletes every entry whose trustee equals the name GetTrustee gives for User, whatever
        ' its type, mask or flags, from the object found by sAMAccountName logonU. The filter has
        ' no objectClass test, so an object of any class with that account name can match.
        Dim Ace
        Dim Dacl As ActiveDs.AccessControlList
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim DE As DirectoryEntry
        Dim Search As New DirectorySearcher(objRoot)
        Search.Filter = "(&(sAMAccountName=" + EscaparFiltroLdap(logonU) + "))"
        Search.SearchScope = SearchScope.Subtree
        Dim ResultPtrc As SearchResultCollection = Search.FindAll
        Dim listaP As New List(Of String)
        DE = New DirectoryEntry(ResultPtrc.Item(0).Path) 'my new object directory base DN 
        ResultPtrc.Dispose()
        DE.Username = WindowsApplication1.Settings.adminLogon
        DE.Password = WindowsApplication1.Settings.adminPassword
        DE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Secure As ActiveDs.IADsSecurityDescriptor = DE.Properties("ntSecurityDescriptor").Value
        Dacl = CType(Secure.DiscretionaryAcl, ActiveDs.AccessControlList)

        Ace = CreateObject("AccessControlEntry")

        Dim trust As String
        trust = GetTrustee(User)
        Dim quitar As New List(Of Object)
        For Each Ace In Dacl
            If Ace.trustee = trust Then
                quitar.Add(Ace)
            End If
        Next
        For Each Ace In quitar
            Dacl.RemoveAce(Ace)
        Next

        Secure.DiscretionaryAcl = Dacl
        DE.Properties("ntSecurityDescriptor").Value = Secure
        Try
            DE.CommitChanges()  'aplicar cambios
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al usuario " + User + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al quitar los permisos al usuario " + User + " se viola una restricción " + ex.Message)
        End Try
        DE.Dispose()
        Search.Dispose()
        objRoot.Dispose()
    End Sub

    ''' <summary>
    ''' Devuelve el nombre de una cuenta tal como lo escribe ADSI en el Trustee de un ACE
    ''' </summary>
    ''' <param name="User">sAMAccountName de la cuenta, o nombre de un principal conocido (SELF, SYSTEM, Everyone...)</param>
    ''' <returns>DOMINIO\cuenta, BUILTIN\grupo, NT AUTHORITY\principal, o el nombre solo para Everyone y CREATOR OWNER</returns>
    Public Shared Function GetTrustee(ByVal User As String) As String
        ' Builds the trustee string that ADSI writes into an ACE; the add and remove methods
        ' compare it with ACE trustees exactly, so its form decides what they match. The account
        ' name is taken from the directory, not from the input.
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim Search As New DirectorySearcher(objRoot)
        Search.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(User) + "))"
        Search.SearchScope = SearchScope.Subtree
        ' Only the two attributes used below are loaded.
        Search.PropertiesToLoad.Add("sAMAccountName")
        Search.PropertiesToLoad.Add("objectSid")
        Try
            Dim ResultPtrc As SearchResultCollection = Search.FindAll
            If ResultPtrc.Count > 0 Then
                Dim cuenta As String = ResultPtrc.Item(0).Properties("sAMAccountName").Item(0).ToString
                ' objectSid comes back as a byte array; offset 0 reads the SID from its start.
                Dim sid As New System.Security.Principal.SecurityIdentifier(CType(ResultPtrc.Item(0).Properties("objectSid").Item(0), Byte()), 0)
                'Los grupos integrados (S-1-5-32-x, en CN=Builtin) pertenecen a BUILTIN y no al dominio
                If sid.Value.StartsWith("S-1-5-32-") Then
                    Return "BUILTIN\" + cuenta
                End If
                ' Example: input "ventas01" stored as "Ventas01" with userDomain "CORP" gives
                ' "CORP\Ventas01".
                Return My.Settings.userDomain + "\" + cuenta
            End If
        Catch ex As Exception
            ' A search error shows a message and returns Nothing, which the callers then use as
            ' the trustee.
            MsgBox("Error al obtener el nombre de la cuenta " + User + " " + ex.Message)
            Return Nothing
        End Try

        'Si no está en el directorio es un principal conocido: Everyone y CREATOR OWNER/GROUP van sin dominio
        If UCase(User) = "EVERYONE" Or UCase(User) = "CREATOR OWNER" Or UCase(User) = "CREATOR GROUP" Then
            ' The test ignores case but the name is returned as typed, so "everyone" stays
            ' "everyone"; any other unknown name, such as SELF, becomes "NT AUTHORITY\SELF".
            Return User
        End If
        Return "NT AUTHORITY\" + User
    End Function

    ''' <summary>
    ''' Copia los permisos explícitos (no heredados) de un objeto a otro
    ''' </summary>
    ''' <param name="source">sAMAccountName del objeto del que se copian los permisos</param>
    ''' <param name="target">sAMAccountName del objeto que recibe los permisos</param>
    Public Shared Sub CopyAces(ByVal source As String, ByVal target As String)
        ' Copies the explicit entries of the source object's DACL to the target's, both found by
        ' sAMAccountName, skipping any that already exist on the target. Trustee strings are
        ' copied as they are, without GetTrustee. Every exception is caught and shown in a message
        ' box.
        Dim Ace
        Dim NewAce
        Dim objRoot As New DirectoryServices.DirectoryEntry()
        objRoot.Username = WindowsApplication1.Settings.adminLogon
        objRoot.Password = WindowsApplication1.Settings.adminPassword
        objRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Try
            Dim Search As New DirectorySearcher(objRoot)
            Search.SearchScope = SearchScope.Subtree
            Search.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(source) + "))"
            ' FindAll runs the search when called, so changing Filter afterwards for the target
            ' leaves the source results unchanged.
            Dim ResultOrigen As SearchResultCollection = Search.FindAll
            Search.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(target) + "))"
            Dim ResultDestino As SearchResultCollection = Search.FindAll
            ' Or evaluates both counts; if either object is not found, nothing is read or written.
            If ResultOrigen.Count = 0 Or ResultDestino.Count = 0 Then
                MsgBox("Error al copiar los permisos, no existe el objeto " + source + " o " + target)
                Exit Sub
            End If

            Dim DEOrigen As New DirectoryEntry(ResultOrigen.Item(0).Path)
            DEOrigen.Username = WindowsApplication1.Settings.adminLogon
            DEOrigen.Password = WindowsApplication1.Settings.adminPassword
            DEOrigen.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim DEDestino As New DirectoryEntry(ResultDestino.Item(0).Path)
            DEDestino.Username = WindowsApplication1.Settings.adminLogon
            DEDestino.Password = WindowsApplication1.Settings.adminPassword
            DEDestino.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim SecureOrigen As ActiveDs.IADsSecurityDescriptor = DEOrigen.Properties("ntSecurityDescriptor").Value
            Dim DaclOrigen As ActiveDs.AccessControlList = CType(SecureOrigen.DiscretionaryAcl, ActiveDs.AccessControlList)
            Dim Secure As ActiveDs.IADsSecurityDescriptor = DEDestino.Properties("ntSecurityDescriptor").Value
            Dim Dacl As ActiveDs.AccessControlList = CType(Secure.DiscretionaryAcl, ActiveDs.AccessControlList)

            For Each Ace In DaclOrigen
                'Los heredados (AceFlags &H10) no se copian, el destino tiene los suyos
                If (Ace.AceFlags And &H10) = 0 Then
                    'Si el destino ya tiene el mismo permiso no se duplica
                    Dim existe As Boolean = False
                    For Each AceDestino In Dacl
                        ' An entry counts as already present only when all six fields are equal;
                        ' Flags is not among them.
                        If AceDestino.Trustee = Ace.Trustee And AceDestino.AccessMask = Ace.AccessMask And AceDestino.AceType = Ace.AceType _
                            And AceDestino.AceFlags = Ace.AceFlags And AceDestino.ObjectType = Ace.ObjectType And AceDestino.InheritedObjectType = Ace.InheritedObjectType Then
                            existe = True
                        End If
                    Next
                    If Not existe Then
                        ' A new ACE is built and filled field by field rather than adding the
                        ' source entry object to the target list.
                        NewAce = CreateObject("AccessControlEntry")
                        NewAce.AccessMask = Ace.AccessMask
                        NewAce.AceType = Ace.AceType
                        NewAce.AceFlags = Ace.AceFlags
                        NewAce.Flags = Ace.Flags
                        'ObjectType e InheritedObjectType solo existen si Flags lo indica (1 y 2)
                        If Ace.Flags And 1 Then NewAce.ObjectType = Ace.ObjectType
                        If Ace.Flags And 2 Then NewAce.InheritedObjectType = Ace.InheritedObjectType
                        NewAce.Trustee = Ace.Trustee
                        Dacl.AddAce(NewAce)
                    End If
                End If
            Next

            Secure.DiscretionaryAcl = Dacl
            DEDestino.Properties("ntSecurityDescriptor").Value = Secure
            ' Only the target is written; the source descriptor is just read.
            DEDestino.CommitChanges()  'aplicar cambios
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para copiar los permisos de " + source + " a " + target + " " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al copiar los permisos de " + source + " a " + target + " se viola una restricción " + ex.Message)
        Catch ex As Exception
            MsgBox("Error al copiar los permisos de " + source + " a " + target + " " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Escapa los caracteres especiales de un valor usado en un filtro LDAP
    ''' </summary>
    Private Shared Function EscaparFiltroLdap(ByVal valor As String) As String
        ' Nothing is returned unchanged.
        If valor Is Nothing Then Return valor
        ' The backslash is replaced first so the backslashes added by the later replacements are
        ' not escaped again; for example "a*(b" becomes "a\2a\28b" and "x\y" becomes "x\5cy".
        Return valor.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

End Class
