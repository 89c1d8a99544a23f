' Stand-in for the LDAP side of ADSI (the LDAP provider under System.DirectoryServices), over
' Novell.Directory.Ldap: connections, ADsPaths, and values in the forms ADSI gives them.
'
' - A path with no server (LDAP://RootDSE, LDAP://<DN>, no path at all) goes where Windows'
'   domain controller locator would send it: Binding.DefaultServer, which is "localhost" unless
'   the environment variable ADMINTOOL_LDAP_SERVER names another host (host or host:port).
' - Binds are simple binds with the user as given (DOMAIN\user or user@dns); the authentication
'   type flags are not used. An entry with no user binds, as Windows would with the logged-on
'   user, with the credentials of the last successful bind in the process (before any, anonymously).
' - Values follow the attribute's syntax in the server's schema (read once per server).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    ''' <summary>A server and the credentials used on it; one open connection per such triple.</summary>
    Friend Class Binding
        Public Shared Property DefaultServer As String = If(Environment.GetEnvironmentVariable("ADMINTOOL_LDAP_SERVER"), "localhost")
        Private Shared lastUser As String, lastPassword As String
        Private Shared ReadOnly pool As New Dictionary(Of String, LdapConnection)
        Private Shared ReadOnly infos As New Dictionary(Of String, ServerInfo)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly PathServer As String   ' the server named in the path, or Nothing
        Public User As String, Password As String

        Public Sub New(ByVal pathServer As String, ByVal user As String, ByVal password As String)
            Me.PathServer = If(String.IsNullOrEmpty(pathServer), Nothing, pathServer)
            Me.User = user
            Me.Password = password
        End Sub

        Public ReadOnly Property Server As String
            Get
                Return If(PathServer, DefaultServer)
            End Get
        End Property

        ''' <summary>"LDAP://server/" or "LDAP://", as the path this binding came from.</summary>
        Public Function PathOf(ByVal dn As String) As String
            Return "LDAP://" & If(PathServer Is Nothing, "", PathServer & "/") & dn.Replace("/", "\/")
        End Function

        ''' <summary>Splits an ADsPath into server (or Nothing) and DN ("" = RootDSE, Nothing = domain root).</summary>
        Public Shared Sub ParsePath(ByVal path As String, ByRef server As String, ByRef dn As String)
            server = Nothing
            dn = Nothing
            If String.IsNullOrEmpty(path) Then Return
            If Not path.StartsWith("LDAP:", StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Nombre de ruta ADSI no válido: " & path, &H80005000)
            Dim rest As String = path.Substring(5).TrimStart("/"c)
            Dim slash As Integer = -1
            For i As Integer = 0 To rest.Length - 1
                If rest(i) = "\"c Then
                    i += 1
                ElseIf rest(i) = "/"c Then
                    slash = i
                    Exit For
                End If
            Next
            If slash >= 0 Then
                server = rest.Substring(0, slash)
                rest = rest.Substring(slash + 1)
            ElseIf rest <> "" AndAlso rest.IndexOf("="c) < 0 AndAlso Not rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                server = rest
                Return
            End If
            If rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                dn = ""
            ElseIf rest <> "" Then
                ' Active Directory also takes ";" between RDNs (RFC 1779); Samba only takes ",".
                dn = Text.RegularExpressions.Regex.Replace(rest.Replace("\/", "/"), "(?<!\\);", ",")
            End If
        End Sub

        Public Function Connection() As LdapConnection
            Dim u As String = If(User, lastUser)
            Dim p As String = If(User Is Nothing, lastPassword, Password)
            Dim key As String = Server.ToLowerInvariant() & "|" & u & "|" & p
            SyncLock pool
                Dim c As LdapConnection = Nothing
                If pool.TryGetValue(key, c) AndAlso c.Connected Then Return c
                c = New LdapConnection()
                Dim host() As String = Server.Split(":"c)
                Try
                    c.Connect(host(0), If(host.Length > 1, Integer.Parse(host(1)), LdapConnection.DEFAULT_PORT))
                    c.Bind(LdapConnection.Ldap_V3, If(u, ""), If(p, ""))
                Catch ex As LdapException
                    Throw Failure(ex)
                End Try
                If u IsNot Nothing Then
                    lastUser = u
                    lastPassword = p
                End If
                pool(key) = c
                Return c
            End SyncLock
        End Function

        ''' <summary>An LDAP error as ADSI reports it: a COMException with the server's text.</summary>
        Public Shared Function Failure(ByVal ex As LdapException) As COMException
            Dim hr As Integer
            Select Case ex.ResultCode
                Case LdapException.NO_SUCH_OBJECT : hr = &H80072030
                Case LdapException.INVALID_CREDENTIALS : hr = &H8007052E
                Case LdapException.INSUFFICIENT_ACCESS_RIGHTS : hr = &H80070005
                Case LdapException.CONSTRAINT_VIOLATION : hr = &H8007202F
                Case LdapException.ENTRY_ALREADY_EXISTS : hr = &H80071392
                Case LdapException.UNWILLING_TO_PERFORM : hr = &H80072035
                ' Any other LDAP result code becomes the generic 0x80004005 (E_FAIL) here, unlike
                ' ADSI, which gives a distinct error code for each LDAP result it maps.
                Case Else : hr = &H80004005
            End Select
            Return New COMException(ex.LdapErrorMessage & " (LDAP " & ex.ResultCode & ": " & ex.resultCodeToString() & ")", hr)
        End Function

        ''' <summary>A control whose value is SEQUENCE { INTEGER n }, n below 128 (the SD flags control).</summary>
        Private Shared Function SdFlags(ByVal n As Integer) As LdapControl
            Return New LdapControl("1.2.840.113556.1.4.801", False, New SByte() {&H30, 3, 2, 1, CSByte(n)})
        End Function

        Public Function Search(ByVal baseDn As String, ByVal scope As Integer, ByVal filter As String, ByVal attrs() As String,
                               Optional ByVal typesOnly As Boolean = False, Optional ByVal readSd As Boolean = False) As List(Of LdapEntry)
            Dim cons As New LdapSearchConstraints()
            cons.MaxResults = 0
            cons.ReferralFollowing = False
            If readSd Then cons.setControls(SdFlags(7))
            Dim list As New List(Of LdapEntry)
            Try
                Dim res As LdapSearchResults = Connection().Search(baseDn, scope, filter, attrs, typesOnly, cons)
                While res.hasMore()
                    Try
                        list.Add(res.next())
                    Catch ex As LdapReferralException
                        ' A continuation reference to another partition: ADSI does not chase it by default.
                    End Try
                End While
            Catch ex As LdapException
                Throw Failure(ex)
            End Try
            Return list
        End Function

        ''' <summary>A filter as Windows' LDAP client reads it, in the strict form: spaces between the
        ''' parts of a filter, "(!attr=value)" and "((attr=value))" are taken there.</summary>
        Public Shared Function StrictFilter(ByVal f As String) As String
            f = f.Trim()
            If Not f.StartsWith("(") Then f = "(" & f & ")"
            Dim i As Integer = 0
            Try
                Dim r As String = FilterPart(f, i)
                If i = f.Length Then Return r
            Catch ex As IndexOutOfRangeException
            End Try
            Throw New ArgumentException("El filtro de búsqueda " & f & " no es válido.")
        End Function

        ''' <summary>Reads the parenthesised filter at f(i) and leaves i after it.</summary>
        Private Shared Function FilterPart(ByVal f As String, ByRef i As Integer) As String
            Dim r As String
            i += 1
            While f(i) = " "c : i += 1 : End While
            Select Case f(i)
                Case "&"c, "|"c
                    r = "(" & f(i)
                    i += 1
                    While f(i) <> ")"c
                        If f(i) = "("c Then
                            r &= FilterPart(f, i)
                        ElseIf f(i) = " "c Then
                            i += 1
                        Else
                            Throw New IndexOutOfRangeException()
                        End If
                    End While
                    r &= ")"
                Case "!"c
                    i += 1
                    While f(i) = " "c : i += 1 : End While
                    r = If(f(i) = "("c, "(!" & FilterPart(f, i) & ")", "(!(" & FilterItem(f, i) & "))")
                Case "("c
                    r = FilterPart(f, i)
                Case Else
                    r = "(" & FilterItem(f, i) & ")"
            End Select
            While f(i) = " "c : i += 1 : End While
            If f(i) <> ")"c Then Throw New IndexOutOfRangeException()
            i += 1
            Return r
        End Function

        Private Shared Function FilterItem(ByVal f As String, ByRef i As Integer) As String
            Dim start As Integer = i
            While f(i) <> ")"c : i += 1 : End While
            Return f.Substring(start, i - start)
        End Function

        Public Function Read(ByVal dn As String, ByVal attrs() As String) As LdapEntry
            Dim l = Search(dn, LdapConnection.SCOPE_BASE, "(objectClass=*)", attrs, False, True)
            Return If(l.Count = 0, Nothing, l(0))
        End Function

        ''' <summary>Modifies with the permissive-modify control, as ADSI does; a descriptor goes DACL only.</summary>
        Public Sub Modify(ByVal dn As String, ByVal mods() As LdapModification, Optional ByVal daclOnly As Boolean = False)
            Dim cons As New LdapConstraints()
            Dim permissive As New LdapControl("1.2.840.113556.1.4.1413", False, Nothing)
            cons.setControls(If(daclOnly, New LdapControl() {permissive, SdFlags(4)}, New LdapControl() {permissive}))
            Try
                Connection().Modify(dn, mods, cons)
            Catch ex As LdapException
                Throw Failure(ex)
            End Try
        End Sub

        Public Sub Add(ByVal entry As LdapEntry)
            Try
                Connection().Add(entry)
            Catch ex As LdapException
                Throw Failure(ex)
            End Try
        End Sub

        Public Sub Delete(ByVal dn As String)
            Try
                Connection().Delete(dn)
            Catch ex As LdapException
                Throw Failure(ex)
            End Try
        End Sub

        Public Sub Rename(ByVal dn As String, ByVal newRdn As String, ByVal newParent As String)
            Try
                Connection().Rename(dn, newRdn, newParent, True)
            Catch ex As LdapException
                Throw Failure(ex)
            End Try
        End Sub

        Public Function Info() As ServerInfo
            Dim si As ServerInfo = Nothing
            If Not infos.TryGetValue(Server, si) Then
                si = New ServerInfo(Me)
                infos(Server) = si
            End If
            Return si
        End Function

        ' ---- values ----

        Public Shared Function Bytes(ByVal v As SByte()) As Byte()
            Dim b(v.Length - 1) As Byte
            Buffer.BlockCopy(v, 0, b, 0, v.Length)
            Return b
        End Function

        Public Shared Function SBytes(ByVal v As Byte()) As SByte()
            Dim b(v.Length - 1) As SByte
            Buffer.BlockCopy(v, 0, b, 0, v.Length)
            Return b
        End Function

        ''' <summary>An attribute's values as ADSI gives them; forSearch gives the DirectorySearcher forms.</summary>
        Public Function ToAdsi(ByVal attr As LdapAttribute, ByVal forSearch As Boolean) As List(Of Object)
            Dim syntax As String = Info().Syntax(attr.Name)
            Dim list As New List(Of Object)
            For Each raw As SByte() In attr.ByteValueArray
                Dim b() As Byte = Bytes(raw)
                Dim s As String = Text.Encoding.UTF8.GetString(b)
                Select Case syntax
                    Case "2.5.5.8" : list.Add(s = "TRUE")
                    Case "2.5.5.9" : list.Add(Integer.Parse(s, CultureInfo.InvariantCulture))
                    Case "2.5.5.16"
                        Dim l As Long = Long.Parse(s, CultureInfo.InvariantCulture)
                        list.Add(If(forSearch, CObj(l), New ActiveDs.LargeInteger(l)))
                    Case "2.5.5.10", "2.5.5.17" : list.Add(b)
                    Case "2.5.5.15" : list.Add(If(forSearch, CObj(b), ReadSd(b)))
                    Case "2.5.5.11"
                        list.Add(DateTime.ParseExact(s, New String() {"yyyyMMddHHmmss'.0Z'", "yyyyMMddHHmmss.f'Z'", "yyMMddHHmmss'Z'"}, CultureInfo.InvariantCulture, DateTimeStyles.None))
                    Case Else : list.Add(s)
                End Select
            Next
            Return list
        End Function

        ''' <summary>One value written back in the attribute's syntax.</summary>
        Public Function FromAdsi(ByVal name As String, ByVal v As Object) As SByte()
            If TypeOf v Is Byte() Then Return SBytes(DirectCast(v, Byte()))
            Dim s As String
            Select Case Info().Syntax(name)
                Case "2.5.5.8" : s = If(CBool(v), "TRUE", "FALSE")
                Case "2.5.5.9" : s = CLng(v).ToString(CultureInfo.InvariantCulture)
                Case "2.5.5.16"
                    s = If(TypeOf v Is ActiveDs.LargeInteger, DirectCast(v, ActiveDs.LargeInteger).ToInt64(), CLng(v)).ToString(CultureInfo.InvariantCulture)
                Case "2.5.5.15"
                    If TypeOf v Is ActiveDs.SecurityDescriptor Then Return SBytes(WriteSd(DirectCast(v, ActiveDs.SecurityDescriptor)))
                    s = CStr(v)
                Case "2.5.5.11"
                    s = CDate(v).ToString(If(Info().UtcTime(name), "yyMMddHHmmss'Z'", "yyyyMMddHHmmss'.0Z'"), CultureInfo.InvariantCulture)
                Case Else
                    s = Convert.ToString(v, CultureInfo.InvariantCulture)
            End Select
            Return SBytes(Text.Encoding.UTF8.GetBytes(s))
        End Function

        ' ---- security descriptors ----

        Private Shared ReadOnly wellKnown As String(,) = {
            {"S-1-1-0", "Everyone"}, {"S-1-3-0", "CREATOR OWNER"}, {"S-1-3-1", "CREATOR GROUP"},
            {"S-1-5-7", "NT AUTHORITY\ANONYMOUS LOGON"}, {"S-1-5-9", "NT AUTHORITY\ENTERPRISE DOMAIN CONTROLLERS"},
            {"S-1-5-10", "NT AUTHORITY\SELF"}, {"S-1-5-11", "NT AUTHORITY\Authenticated Users"},
            {"S-1-5-18", "NT AUTHORITY\SYSTEM"}}

        ''' <summary>A SID as ADSI names a trustee: DOMAIN\account, BUILTIN\group, a well-known name, or the SID.</summary>
        Public Function TrusteeOf(ByVal sid As SecurityIdentifier) As String
            Dim s As String = sid.Value
            For i As Integer = 0 To wellKnown.GetLength(0) - 1
                If wellKnown(i, 0) = s Then Return wellKnown(i, 1)
            Next
            Dim si = Info()
            SyncLock si.Names
                Dim n As String = Nothing
                If si.Names.TryGetValue(s, n) Then Return n
                Dim bin(sid.BinaryLength - 1) As Byte
                sid.GetBinaryForm(bin, 0)
                Dim f As New Text.StringBuilder("(objectSid=")
                For Each x As Byte In bin
                    f.Append("\" & x.ToString("x2"))
                Next
                ' A SID that is neither in the table above nor found under the default naming
                ' context keeps its S-1-... text here, unlike Windows, which also names other
                ' well-known SIDs (other NT AUTHORITY accounts, for example) through its own
                ' account lookup.
                n = s
                For Each e In Search(si.DefaultNC, LdapConnection.SCOPE_SUB, f.Append(")").ToString(), New String() {"sAMAccountName"})
                    Dim sam = e.getAttribute("sAMAccountName")
                    If sam IsNot Nothing Then n = If(s.StartsWith("S-1-5-32-"), "BUILTIN", si.NetBios) & "\" & sam.StringValue
                Next
                si.Names(s) = n
                Return n
            End SyncLock
        End Function

        ''' <summary>The SID of a trustee named as TrusteeOf names it (or as a SID, or user@dns).</summary>
        Public Function SidOf(ByVal trustee As String) As SecurityIdentifier
            For i As Integer = 0 To wellKnown.GetLength(0) - 1
                If String.Equals(wellKnown(i, 1), trustee, StringComparison.OrdinalIgnoreCase) Then Return New SecurityIdentifier(wellKnown(i, 0))
            Next
            If trustee.StartsWith("S-1-", StringComparison.OrdinalIgnoreCase) Then Return New SecurityIdentifier(trustee)
            Dim si = Info()
            Dim parts() As String = trustee.Split("\"c)
            Dim name As String = parts(parts.Length - 1).Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
            Dim builtin As Boolean = parts.Length > 1 AndAlso parts(0).Equals("BUILTIN", StringComparison.OrdinalIgnoreCase)
            Dim filter As String = If(parts.Length = 1 AndAlso name.Contains("@"), "(userPrincipalName=" & name & ")", "(sAMAccountName=" & name & ")")
            For Each e In Search(si.DefaultNC, LdapConnection.SCOPE_SUB, filter, New String() {"objectSid"})
                Dim sid As New SecurityIdentifier(Bytes(e.getAttribute("objectSid").ByteValue), 0)
                ' The domain part of DOMAIN\name is only checked for BUILTIN: any other domain
                ' name is ignored, and the first match in this server's default naming context
                ' wins. Windows instead resolves the name in the domain that is given.
                If sid.Value.StartsWith("S-1-5-32-") = builtin Then Return sid
            Next
            Throw New COMException("No se ha efectuado ninguna asignación entre los nombres de cuenta y los identificadores de seguridad: " & trustee, &H80070534)
        End Function

        Private Shared Function GuidText(ByVal g As Guid) As String
            Return g.ToString("B").ToUpperInvariant()
        End Function

        Public Function ReadSd(ByVal b() As Byte) As ActiveDs.SecurityDescriptor
            Dim raw As New RawSecurityDescriptor(b, 0)
            Dim sd As New ActiveDs.SecurityDescriptor()
            If raw.Owner IsNot Nothing Then sd.Owner = TrusteeOf(raw.Owner)
            If raw.Group IsNot Nothing Then sd.Group = TrusteeOf(raw.Group)
            sd.Control = CInt(raw.ControlFlags)
            Dim acl As ActiveDs.AccessControlList = DirectCast(sd.DiscretionaryAcl, ActiveDs.AccessControlList)
            If raw.DiscretionaryAcl Is Nothing Then Return sd
            For Each ace As GenericAce In raw.DiscretionaryAcl
                Dim k As KnownAce = TryCast(ace, KnownAce)
                If k Is Nothing Then Continue For
                Dim e As New ActiveDs.AccessControlEntry() With {.AceType = CInt(ace.AceType), .AceFlags = CInt(ace.AceFlags),
                    .AccessMask = k.AccessMask, .Trustee = TrusteeOf(k.SecurityIdentifier)}
                Dim o As ObjectAce = TryCast(ace, ObjectAce)
                If o IsNot Nothing Then
                    e.Flags = CInt(o.ObjectAceFlags)
                    If (o.ObjectAceFlags And ObjectAceFlags.ObjectAceTypePresent) <> 0 Then e.ObjectType = GuidText(o.ObjectAceType)
                    If (o.ObjectAceFlags And ObjectAceFlags.InheritedObjectAceTypePresent) <> 0 Then e.InheritedObjectType = GuidText(o.InheritedObjectAceType)
                End If
                acl.AddAce(e)
            Next
            Return sd
        End Function

        Public Function WriteSd(ByVal sd As ActiveDs.SecurityDescriptor) As Byte()
            Dim acl As New RawAcl(GenericAcl.AclRevisionDS, 0)
            For Each e As ActiveDs.AccessControlEntry In DirectCast(sd.DiscretionaryAcl, IEnumerable)
                Dim flags As AceFlags = CType(e.AceFlags, AceFlags)
                Dim allow As AceQualifier = If(e.AceType = 0 OrElse e.AceType = 5, AceQualifier.AccessAllowed, AceQualifier.AccessDenied)
                Dim sid As SecurityIdentifier = SidOf(e.Trustee)
                If e.AceType = 5 OrElse e.AceType = 6 Then
                    Dim oflags As ObjectAceFlags = CType(e.Flags And 3, ObjectAceFlags)
                    Dim t As Guid = If((oflags And ObjectAceFlags.ObjectAceTypePresent) <> 0, New Guid(e.ObjectType), Guid.Empty)
                    Dim it As Guid = If((oflags And ObjectAceFlags.InheritedObjectAceTypePresent) <> 0, New Guid(e.InheritedObjectType), Guid.Empty)
                    acl.InsertAce(acl.Count, New ObjectAce(flags, allow, e.AccessMask, sid, oflags, t, it, False, Nothing))
                Else
                    acl.InsertAce(acl.Count, New CommonAce(flags, allow, e.AccessMask, sid, False, Nothing))
                End If
            Next
            Dim control As ControlFlags = (CType(sd.Control, ControlFlags) Or ControlFlags.DiscretionaryAclPresent Or ControlFlags.SelfRelative) And Not ControlFlags.SystemAclPresent
            Dim raw As New RawSecurityDescriptor(control, If(String.IsNullOrEmpty(sd.Owner), Nothing, SidOf(sd.Owner)),
                                                 If(String.IsNullOrEmpty(sd.Group), Nothing, SidOf(sd.Group)), Nothing, acl)
            Dim b(raw.BinaryLength - 1) As Byte
            raw.GetBinaryForm(b, 0)
            Return b
        End Function
    End Class

    ''' <summary>What is read once per server: naming contexts, NetBIOS name, attribute syntaxes, SID names.</summary>
    Friend Class ServerInfo
        Public ReadOnly DefaultNC, ConfigNC, NetBios As String
        Public ReadOnly Names As New Dictionary(Of String, String)
        Private ReadOnly syntaxes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly utc As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal b As Binding)
            Dim root = b.Read("", New String() {"defaultNamingContext", "configurationNamingContext", "schemaNamingContext"})
            DefaultNC = root.getAttribute("defaultNamingContext").StringValue
            ConfigNC = root.getAttribute("configurationNamingContext").StringValue
            For Each e In b.Search(root.getAttribute("schemaNamingContext").StringValue, LdapConnection.SCOPE_ONE, "(objectClass=attributeSchema)",
                                   New String() {"lDAPDisplayName", "attributeSyntax", "oMSyntax"})
                Dim n As String = e.getAttribute("lDAPDisplayName").StringValue
                syntaxes(n) = e.getAttribute("attributeSyntax").StringValue
                If e.getAttribute("oMSyntax").StringValue = "23" Then utc.Add(n)
            Next
            For Each e In b.Search("CN=Partitions," & ConfigNC, LdapConnection.SCOPE_ONE, "(&(nETBIOSName=*)(nCName=" & DefaultNC & "))", New String() {"nETBIOSName"})
                NetBios = e.getAttribute("nETBIOSName").StringValue
            Next
        End Sub

        Public Function Syntax(ByVal name As String) As String
            Dim s As String = Nothing
            syntaxes.TryGetValue(name, s)
            Return s
        End Function

        Public Function UtcTime(ByVal name As String) As Boolean
            Return utc.Contains(name)
        End Function

        ''' <summary>ejemplo.test from DC=ejemplo,DC=test.</summary>
        Public ReadOnly Property DnsDomain As String
            Get
                Return String.Join(".", DefaultNC.Split(","c).Select(Function(p) p.Substring(p.IndexOf("="c) + 1)))
            End Get
        End Property
    End Class

End Namespace
