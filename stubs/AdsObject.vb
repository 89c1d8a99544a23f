' Stand-in for the ADSI LDAP provider's directory object (the COM object behind
' DirectoryEntry.NativeObject and GetObject("LDAP://...")), with the IADs, IADsUser, IADsGroup
' and CDOEXM (IMailboxStore, IExchangeMailbox) members AdminTool calls. It holds the property
' cache that DirectoryEntry.Properties shows; changes reach the directory at SetInfo
' (DirectoryEntry.CommitChanges), except SetPassword and group Add, which ADSI also does at once.
Imports System.Collections
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Novell.Directory.Ldap

Namespace ActiveDs

    Public Class ADsObject
        Implements IADsUser, CDOEXM.IMailboxStore, CDOEXM.IExchangeMailbox

        Friend ReadOnly Bind As Binding
        Friend Dn As String                  ' "" is the RootDSE
        Friend NewClass As String            ' the class of an entry made by Children.Add, until committed
        Private ReadOnly cache As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly changed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly tried As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private loaded As Boolean

        Friend Sub New(ByVal path As String, ByVal user As String, ByVal password As String)
            Dim server As String = Nothing
            Binding.ParsePath(path, server, Dn)
            Bind = New Binding(server, user, password)
            If Dn Is Nothing Then Dn = Bind.Info().DefaultNC
        End Sub

        Friend Sub New(ByVal from As Binding, ByVal dn As String, ByVal newClass As String)
            Bind = New Binding(from.PathServer, from.User, from.Password)
            Me.Dn = dn
            Me.NewClass = newClass
        End Sub

        Friend ReadOnly Property ADsPath As String
            Get
                Return Bind.PathOf(If(Dn = "", "RootDSE", Dn))
            End Get
        End Property

        Friend ReadOnly Property Name As String
            Get
                Return If(Dn = "", "RootDSE", SplitDn(Dn)(0))
            End Get
        End Property

        ''' <summary>RDN and parent of a DN, at the first comma that is not escaped.</summary>
        Friend Shared Function SplitDn(ByVal dn As String) As String()
            For i As Integer = 0 To dn.Length - 1
                If dn(i) = "\"c Then
                    i += 1
                ElseIf dn(i) = ","c Then
                    Return New String() {dn.Substring(0, i), dn.Substring(i + 1)}
                End If
            Next
            Return New String() {dn, ""}
        End Function

        ''' <summary>The cached values of an attribute (the list itself); the first use loads the entry.</summary>
        Friend Function Values(ByVal name As String) As List(Of Object)
            Dim v As List(Of Object) = Nothing
            If cache.TryGetValue(name, v) Then Return v
            If Not loaded AndAlso NewClass Is Nothing Then
                Refresh(Nothing)
                loaded = True
            End If
            ' Attributes that "*" leaves out (constructed ones, some descriptors) are asked for by name once.
            If Not cache.ContainsKey(name) AndAlso NewClass Is Nothing AndAlso tried.Add(name) Then Refresh(New String() {name})
            If Not cache.TryGetValue(name, v) Then
                v = New List(Of Object)
                cache(name) = v
            End If
            Return v
        End Function

        Friend Sub MarkChanged(ByVal name As String)
            changed.Add(name)
        End Sub

        Private Sub SetValue(ByVal name As String, ByVal value As Object)
            Dim v = Values(name)
            v.Clear()
            If value IsNot Nothing Then v.Add(value)
            changed.Add(name)
        End Sub

        ''' <summary>GetInfo (names Nothing) or GetInfoEx: reloads the cache, keeping unsaved changes.</summary>
        Friend Sub Refresh(ByVal names() As String)
            Dim e As LdapEntry = Bind.Read(Dn, If(names, New String() {"*"}))
            If e Is Nothing Then Throw New COMException("No existe el objeto en el servidor: " & Dn, &H80072030)
            Dim got As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each a As LdapAttribute In e.getAttributeSet()
                ' Descriptors are read when asked for by name: most loads never need them.
                If names Is Nothing AndAlso Bind.Info().Syntax(a.Name) = "2.5.5.15" Then Continue For
                got.Add(a.Name)
                If Not changed.Contains(a.Name) Then cache(a.Name) = Bind.ToAdsi(a, False)
            Next
            If names IsNot Nothing Then
                For Each n In names
                    If Not got.Contains(n) AndAlso Not changed.Contains(n) Then cache(n) = New List(Of Object)
                Next
            End If
        End Sub

        Private Function Attr(ByVal name As String) As LdapAttribute
            Dim a As New LdapAttribute(name)
            For Each v In cache(name)
                a.addValue(Bind.FromAdsi(name, v))
            Next
            Return a
        End Function

        ''' <summary>IADs.SetInfo: adds a new entry, or writes the changed attributes (replace, or delete when emptied).</summary>
        Friend Sub SetInfo()
            If NewClass IsNot Nothing Then
                Dim attrs As New LdapAttributeSet()
                attrs.Add(New LdapAttribute("objectClass", NewClass))
                For Each n In changed
                    If cache(n).Count > 0 Then attrs.Add(Attr(n))
                Next
                Bind.Add(New LdapEntry(Dn, attrs))
                NewClass = Nothing
            ElseIf changed.Count > 0 Then
                StampMail()
                Dim mods = changed.Select(Function(n) If(cache(n).Count = 0,
                    New LdapModification(LdapModification.DELETE, New LdapAttribute(n)),
                    New LdapModification(LdapModification.REPLACE, Attr(n)))).ToArray()
                Bind.Modify(Dn, mods, changed.Contains("nTSecurityDescriptor"))
            End If
            changed.Clear()
        End Sub

        ''' <summary>What Exchange's Recipient Update Service stamps at a write: an object given
        ''' legacyExchangeDN and mailNickname but no mail gets alias@domain as mail and primary SMTP
        ''' address; when proxyAddresses change, mail follows the primary SMTP address.</summary>
        Private Sub StampMail()
            If changed.Contains("proxyAddresses") Then
                Dim primary = Values("proxyAddresses").Select(Function(p) CStr(p)).FirstOrDefault(Function(p) p.StartsWith("SMTP:", StringComparison.Ordinal))
                If primary IsNot Nothing Then SetValue("mail", primary.Substring(5))
            End If
            If (changed.Contains("legacyExchangeDN") OrElse changed.Contains("mailNickname")) AndAlso Values("legacyExchangeDN").Count > 0 _
                AndAlso Values("mailNickname").Count > 0 AndAlso Values("mail").Count = 0 Then
                Dim smtp As String = CStr(Values("mailNickname")(0)) & "@" & Bind.Info().DnsDomain
                SetValue("mail", smtp)
                Values("proxyAddresses").Add("SMTP:" & smtp)
                changed.Add("proxyAddresses")
            End If
        End Sub

        ''' <summary>Moves this entry under another parent (DirectoryEntry.MoveTo).</summary>
        Friend Sub MoveTo(ByVal parentDn As String)
            Dim rdn As String = SplitDn(Dn)(0)
            Bind.Rename(Dn, rdn, parentDn)
            Dn = rdn & "," & parentDn
        End Sub

        ' ---- IADs ----

        Public Function [Get](ByVal bstrName As String) As Object
            Dim v = Values(bstrName)
            If v.Count = 0 Then Throw New COMException("No se encuentra la propiedad en la caché: " & bstrName, &H8000500D)
            Return If(v.Count = 1, v(0), v.ToArray())
        End Function

        ''' <summary>The Exchange attribute that AdminTool reads late-bound, as ADSI's IDispatch shows attributes.</summary>
        Public ReadOnly Property securityProtocol As Object
            Get
                Return [Get]("securityProtocol")
            End Get
        End Property

        ' ---- IADsContainer ----

        ''' <summary>Moves (or, from the same container, renames) the entry at SourceName here; returns it.</summary>
        Public Function MoveHere(ByVal SourceName As String, ByVal NewName As String) As Object
            Dim server As String = Nothing, src As String = Nothing
            Binding.ParsePath(SourceName, server, src)
            Dim rdn As String = If(String.IsNullOrEmpty(NewName), SplitDn(src)(0), NewName)
            Bind.Rename(src, rdn, Dn)
            Return New ADsObject(Bind, rdn & "," & Dn, Nothing)
        End Function

        ' ---- IADsUser ----

        Public Property AccountDisabled As Boolean Implements IADsUser.AccountDisabled
            Get
                Return (CInt([Get]("userAccountControl")) And 2) <> 0
            End Get
            Set(ByVal value As Boolean)
                Dim uac As Integer = CInt([Get]("userAccountControl"))
                SetValue("userAccountControl", If(value, uac Or 2, uac And Not 2))
            End Set
        End Property

        ''' <summary>accountExpires in local time; "never" (0 or the largest value) reads as 1/1/1970, as in ADSI.</summary>
        Public Property AccountExpirationDate As Date
            Get
                Dim l As Long = DirectCast([Get]("accountExpires"), LargeInteger).ToInt64()
                Return If(l = 0 OrElse l = Long.MaxValue, #1/1/1970#, DateTime.FromFileTime(l))
            End Get
            Set(ByVal value As Date)
                SetValue("accountExpires", New LargeInteger(value.ToFileTime()))
            End Set
        End Property

        ''' <summary>Locked while lockoutTime is not zero; only unlocking (False) can be set.</summary>
        Public Property IsAccountLocked As Boolean
            Get
                Dim v = Values("lockoutTime")
                Return v.Count > 0 AndAlso DirectCast(v(0), LargeInteger).ToInt64() <> 0
            End Get
            Set(ByVal value As Boolean)
                If value Then Throw New COMException("Solo se puede desbloquear una cuenta", &H80005008)
                SetValue("lockoutTime", New LargeInteger(0))
            End Set
        End Property

        ''' <summary>Sets the password at once, as unicodePwd (the quoted password in UTF-16).</summary>
        Public Sub SetPassword(ByVal NewPassword As String)
            Dim pwd As New LdapAttribute("unicodePwd", Binding.SBytes(Text.Encoding.Unicode.GetBytes(ChrW(34) & NewPassword & ChrW(34))))
            Bind.Modify(Dn, New LdapModification() {New LdapModification(LdapModification.REPLACE, pwd)})
        End Sub

        ' ---- IADsGroup ----

        ''' <summary>The members, one ADSI object each.</summary>
        Public Function Members() As Object
            Return Values("member").Select(Function(m) New ADsObject(Bind, CStr(m), Nothing)).ToList()
        End Function

        ''' <summary>Adds the object at bstrNewItem (an ADsPath) to the group at once.</summary>
        Public Sub Add(ByVal bstrNewItem As String)
            Dim server As String = Nothing, dn As String = Nothing
            Binding.ParsePath(bstrNewItem, server, dn)
            Bind.Modify(Me.Dn, New LdapModification() {New LdapModification(LdapModification.ADD, New LdapAttribute("member", dn))})
            If Not changed.Contains("member") Then
                cache.Remove("member")
                tried.Remove("member")
            End If
        End Sub

        ' ---- CDOEXM ----

        ''' <summary>The mailbox's own descriptor (msExchMailboxSecurityDescriptor).</summary>
        Public Property MailboxRights As Object Implements CDOEXM.IExchangeMailbox.MailboxRights
            Get
                Dim v = Values("msExchMailboxSecurityDescriptor")
                Return If(v.Count = 0, New SecurityDescriptor(), v(0))
            End Get
            Set(ByVal value As Object)
                SetValue("msExchMailboxSecurityDescriptor", value)
            End Set
        End Property

        ''' <summary>The value of attr on the nearest ancestor of dn of the given class.</summary>
        Private Function Ancestor(ByVal dn As String, ByVal objectClass As String, ByVal attr As String) As String
            Dim p As String = SplitDn(dn)(1)
            While p <> ""
                Dim e = Bind.Read(p, New String() {"objectClass", attr})
                If e.getAttribute("objectClass").StringValueArray.Contains(objectClass, StringComparer.OrdinalIgnoreCase) Then
                    Return e.getAttribute(attr).StringValue
                End If
                p = SplitDn(p)(1)
            End While
            Throw New COMException("No se encuentra el " & objectClass & " del almacén " & dn, &H80072030)
        End Function

        Private Shared Function StoreDn(ByVal url As String) As String
            Dim server As String = Nothing, dn As String = Nothing
            If url.StartsWith("LDAP:", StringComparison.OrdinalIgnoreCase) Then Binding.ParsePath(url, server, dn) Else dn = url
            Return dn
        End Function

        ''' <summary>Mail-enables the user with a mailbox in the store HomeMDBURL (a DN or an ADsPath).</summary>
        Public Sub CreateMailbox(ByVal HomeMDBURL As String) Implements CDOEXM.IMailboxStore.CreateMailbox
            Dim store As String = StoreDn(HomeMDBURL)
            Dim nick As String = CStr(If(Values("mailNickname").FirstOrDefault(), [Get]("sAMAccountName")))
            Dim smtp As String = nick & "@" & Bind.Info().DnsDomain
            SetValue("homeMDB", store)
            SetValue("msExchHomeServerName", Ancestor(store, "msExchExchangeServer", "legacyExchangeDN"))
            SetValue("mailNickname", nick)
            SetValue("legacyExchangeDN", Ancestor(store, "msExchAdminGroup", "legacyExchangeDN") & "/cn=Recipients/cn=" & nick)
            SetValue("msExchMailboxGuid", Guid.NewGuid().ToByteArray())
            SetValue("mDBUseDefaults", True)
            Dim proxies = Values("proxyAddresses")
            If Not proxies.Any(Function(p) CStr(p).StartsWith("SMTP:", StringComparison.Ordinal)) Then
                proxies.Add("SMTP:" & smtp)
                changed.Add("proxyAddresses")
            End If
            If Values("mail").Count = 0 Then SetValue("mail", smtp)
            ' A new mailbox gives its owner (SELF) full mailbox access and read permission.
            Dim rights As New SecurityDescriptor()
            DirectCast(rights.DiscretionaryAcl, AccessControlList).AddAce(New AccessControlEntry() With {
                .Trustee = "NT AUTHORITY\SELF", .AccessMask = &H20001, .AceType = 0, .AceFlags = 2})
            SetValue("msExchMailboxSecurityDescriptor", rights)
        End Sub

        Public Sub MoveMailbox(ByVal HomeMDBURL As String) Implements CDOEXM.IMailboxStore.MoveMailbox
            Dim store As String = StoreDn(HomeMDBURL)
            SetValue("homeMDB", store)
            SetValue("msExchHomeServerName", Ancestor(store, "msExchExchangeServer", "legacyExchangeDN"))
        End Sub

        Public Sub DeleteMailbox() Implements CDOEXM.IMailboxStore.DeleteMailbox
            For Each n In {"homeMDB", "msExchHomeServerName", "mailNickname", "legacyExchangeDN", "msExchMailboxGuid",
                           "mDBUseDefaults", "proxyAddresses", "mail", "msExchMailboxSecurityDescriptor"}
                SetValue(n, Nothing)
            Next
        End Sub

    End Class

End Namespace
