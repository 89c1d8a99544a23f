' Stand-in for System.DirectoryServices (the .NET layer over ADSI): only the members AdminTool
' calls, over the ADSI object of AdsObject.vb and the LDAP binding of Ldap.vb (see there for
' where paths without a server go and which credentials an entry without a user binds with).
' Mono's own copy is not usable here: it lacks NativeObject, Invoke, InvokeGet, InvokeSet and
' ObjectSecurity, reads LDAP://RootDSE as a host name and writes every value as a string.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Reflection
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    ''' <summary>Kept for the callers; every bind here is a simple bind.</summary>
    <Flags>
    Public Enum AuthenticationTypes
        Secure = 1
        Delegation = 256
    End Enum

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    Public Enum ActiveDirectoryRights
        ExtendedRight = 256
    End Enum

    Public Class DirectoryEntry
        Implements IDisposable

        Private _path As String
        Private _user As String, _password As String
        Private ads As ActiveDs.ADsObject
        Private security As ActiveDirectorySecurity

        Public Sub New()
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String)
            _path = path
            _user = username
            _password = password
        End Sub

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String, ByVal authenticationType As AuthenticationTypes)
            Me.New(path, username, password)
            Me.AuthenticationType = authenticationType
        End Sub

        ''' <summary>Wraps an ADSI object (or, given a string, a path).</summary>
        Public Sub New(ByVal adsObject As Object)
            If TypeOf adsObject Is String Then _path = CStr(adsObject) Else ads = DirectCast(adsObject, ActiveDs.ADsObject)
        End Sub

        Friend Function Native() As ActiveDs.ADsObject
            If ads Is Nothing Then ads = New ActiveDs.ADsObject(_path, _user, _password)
            Return ads
        End Function

        Public Property Username As String
            Get
                Return _user
            End Get
            Set(ByVal value As String)
                _user = value
                If ads IsNot Nothing Then ads.Bind.User = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                If ads IsNot Nothing Then ads.Bind.Password = value
            End Set
        End Property

        Public Property AuthenticationType As AuthenticationTypes = AuthenticationTypes.Secure

        Public Property Path As String
            Get
                Return If(ads IsNot Nothing, ads.ADsPath, If(_path, ""))
            End Get
            Set(ByVal value As String)
                _path = value
                ads = Nothing
                security = Nothing
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Native().Name
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return New PropertyCollection(Native())
            End Get
        End Property

        Public ReadOnly Property Children As DirectoryEntries
            Get
                Return New DirectoryEntries(Native())
            End Get
        End Property

        Public ReadOnly Property Parent As DirectoryEntry
            Get
                Dim e As New DirectoryEntry(CObj(New ActiveDs.ADsObject(Native().Bind, ActiveDs.ADsObject.SplitDn(Native().Dn)(1), Nothing)))
                e.Username = Username
                e.Password = Password
                Return e
            End Get
        End Property

        ''' <summary>The ADSI object, bound (read) on first use.</summary>
        Public ReadOnly Property NativeObject As Object
            Get
                Native().Values("objectClass")
                Return ads
            End Get
        End Property

        Public ReadOnly Property ObjectSecurity As ActiveDirectorySecurity
            Get
                If security Is Nothing Then security = New ActiveDirectorySecurity(Native())
                Return security
            End Get
        End Property

        Public Sub CommitChanges()
            If ads IsNot Nothing Then ads.SetInfo()
        End Sub

        Public Sub RefreshCache(ByVal propertyNames() As String)
            Native().Refresh(propertyNames)
        End Sub

        Public Sub MoveTo(ByVal newParent As DirectoryEntry)
            Native().MoveTo(newParent.Native().Dn)
        End Sub

        ''' <summary>Calls an ADSI method; its failure comes wrapped in a TargetInvocationException, as in .NET.</summary>
        Public Function Invoke(ByVal methodName As String, ByVal ParamArray args() As Object) As Object
            Return Call_(methodName, BindingFlags.InvokeMethod, args)
        End Function

        Public Function InvokeGet(ByVal propertyName As String) As Object
            Return Call_(propertyName, BindingFlags.GetProperty, Nothing)
        End Function

        Public Sub InvokeSet(ByVal propertyName As String, ByVal ParamArray args() As Object)
            Call_(propertyName, BindingFlags.SetProperty, args)
        End Sub

        Private Function Call_(ByVal name As String, ByVal kind As BindingFlags, ByVal args() As Object) As Object
            Return GetType(ActiveDs.ADsObject).InvokeMember(name, kind Or BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance,
                                                            Nothing, NativeObject, args)
        End Function

        ''' <summary>
        ''' Close and Dispose do nothing in this stub, so the entry stays bound and usable
        ''' afterwards; in .NET, Close releases the bound ADSI object and a later use binds it
        ''' again.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PropertyCollection
        Private ReadOnly ads As ActiveDs.ADsObject

        Friend Sub New(ByVal ads As ActiveDs.ADsObject)
            Me.ads = ads
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                Return New PropertyValueCollection(ads, propertyName)
            End Get
        End Property
    End Class

    ''' <summary>One attribute's values in the entry's cache; every change marks it for CommitChanges.</summary>
    Public Class PropertyValueCollection
        Implements IEnumerable

        Private ReadOnly ads As ActiveDs.ADsObject
        Private ReadOnly name As String

        Friend Sub New(ByVal ads As ActiveDs.ADsObject, ByVal name As String)
            Me.ads = ads
            Me.name = name
        End Sub

        Private Function List() As List(Of Object)
            Return ads.Values(name)
        End Function

        ''' <summary>Nothing, the one value, or all values as Object().</summary>
        Public Property Value As Object
            Get
                Dim l = List()
                Return If(l.Count = 0, Nothing, If(l.Count = 1, l(0), l.ToArray()))
            End Get
            Set(ByVal v As Object)
                Dim l = List()
                l.Clear()
                If TypeOf v Is Array AndAlso Not TypeOf v Is Byte() Then
                    l.AddRange(DirectCast(v, Array).Cast(Of Object)())
                ElseIf v IsNot Nothing Then
                    l.Add(v)
                End If
                ads.MarkChanged(name)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return List()(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Public Function Add(ByVal value As Object) As Integer
            List().Add(value)
            ads.MarkChanged(name)
            Return List().Count - 1
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As Object)
            List().Insert(index, value)
            ads.MarkChanged(name)
        End Sub

        Public Sub Clear()
            List().Clear()
            ads.MarkChanged(name)
        End Sub

        Public Function Contains(ByVal value As Object) As Boolean
            Return List().Contains(value)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().ToArray().GetEnumerator()
        End Function
    End Class

    Public Class DirectoryEntries
        Private ReadOnly parent As ActiveDs.ADsObject

        Friend Sub New(ByVal parent As ActiveDs.ADsObject)
            Me.parent = parent
        End Sub

        Private Function Entry(ByVal ads As ActiveDs.ADsObject) As DirectoryEntry
            Dim e As New DirectoryEntry(CObj(ads))
            e.Username = parent.Bind.User
            e.Password = parent.Bind.Password
            Return e
        End Function

        ''' <summary>The child with this RDN (e.g. "OU=Ventas"); it must exist.</summary>
        Public Function Find(ByVal name As String) As DirectoryEntry
            Dim child As New ActiveDs.ADsObject(parent.Bind, name & "," & parent.Dn, Nothing)
            child.Values("objectClass")
            Return Entry(child)
        End Function

        ''' <summary>A new child, created in the directory by its CommitChanges.</summary>
        Public Function Add(ByVal name As String, ByVal schemaClassName As String) As DirectoryEntry
            Return Entry(New ActiveDs.ADsObject(parent.Bind, name & "," & parent.Dn, schemaClassName))
        End Function

        Public Sub Remove(ByVal entry As DirectoryEntry)
            parent.Bind.Delete(entry.Native().Dn)
        End Sub
    End Class

    Public Class DirectorySearcher
        Implements IDisposable

        Public Property SearchRoot As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        Public ReadOnly Property PropertiesToLoad As New StringCollection()
        Public Property PropertyNamesOnly As Boolean
        ''' <summary>
        ''' PageSize is stored but never read in this stub, so FindAll always runs one unpaged
        ''' search; in .NET, a nonzero PageSize makes the search paged.
        ''' </summary>
        Public Property PageSize As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        Public Function FindAll() As SearchResultCollection
            Dim root As DirectoryEntry = If(SearchRoot, New DirectoryEntry())
            Dim ads = root.Native()
            Dim attrs() As String = If(PropertiesToLoad.Count = 0, Nothing, PropertiesToLoad.Cast(Of String)().ToArray())
            Dim results As New SearchResultCollection()
            For Each e In ads.Bind.Search(ads.Dn, CInt(SearchScope), Binding.StrictFilter(Filter), attrs, PropertyNamesOnly)
                Dim path As String = ads.Bind.PathOf(e.DN)
                Dim props As New ResultPropertyCollection()
                For Each a As LdapAttribute In e.getAttributeSet()
                    props.Add(a.Name.ToLowerInvariant(), If(PropertyNamesOnly, New List(Of Object), ads.Bind.ToAdsi(a, True)))
                Next
                props.Add("adspath", New List(Of Object) From {path})
                results.Add(New SearchResult(path, props, root.Username, root.Password))
            Next
            Return results
        End Function

        Public Function FindOne() As SearchResult
            Return FindAll().Cast(Of SearchResult)().FirstOrDefault()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResultCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly list As New List(Of SearchResult)

        Friend Sub Add(ByVal r As SearchResult)
            list.Add(r)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SearchResult
            Get
                Return list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function

        ''' <summary>
        ''' Every result is already held in memory, so Dispose does nothing in this stub; in .NET,
        ''' it releases the search handle that the results are read through.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly user, password As String

        Friend Sub New(ByVal path As String, ByVal props As ResultPropertyCollection, ByVal user As String, ByVal password As String)
            Me.Path = path
            Me.Properties = props
            Me.user = user
            Me.password = password
        End Sub

        Public ReadOnly Property Path As String
        Public ReadOnly Property Properties As ResultPropertyCollection

        ''' <summary>The entry found, with the credentials of the search root.</summary>
        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(Path, user, password)
        End Function
    End Class

    ''' <summary>A result's attributes by lower-case name, values as DirectorySearcher gives them.</summary>
    Public Class ResultPropertyCollection
        Private ReadOnly props As New Dictionary(Of String, ResultPropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Friend Sub Add(ByVal name As String, ByVal values As List(Of Object))
            props(name) = New ResultPropertyValueCollection(values)
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As ResultPropertyValueCollection
            Get
                Dim v As ResultPropertyValueCollection = Nothing
                Return If(props.TryGetValue(name, v), v, New ResultPropertyValueCollection(New List(Of Object)))
            End Get
        End Property
    End Class

    Public Class ResultPropertyValueCollection
        Implements IEnumerable

        Private ReadOnly values As List(Of Object)

        Friend Sub New(ByVal values As List(Of Object))
            Me.values = values
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return values.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return values(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return values.GetEnumerator()
        End Function
    End Class

    ''' <summary>An entry's DACL (in its nTSecurityDescriptor) as access rules; written by CommitChanges.</summary>
    Public Class ActiveDirectorySecurity
        Private ReadOnly ads As ActiveDs.ADsObject

        Friend Sub New(ByVal ads As ActiveDs.ADsObject)
            Me.ads = ads
        End Sub

        Private Function Aces() As List(Of ActiveDs.AccessControlEntry)
            Dim sd = DirectCast(ads.Values("nTSecurityDescriptor")(0), ActiveDs.SecurityDescriptor)
            Return DirectCast(sd.DiscretionaryAcl, ActiveDs.AccessControlList).Aces
        End Function

        Public Function GetAccessRules(ByVal includeExplicit As Boolean, ByVal includeInherited As Boolean, ByVal targetType As Type) As AuthorizationRuleCollection
            Dim rules As New AuthorizationRuleCollection()
            For Each e In Aces()
                Dim inherited As Boolean = (e.AceFlags And AceFlags.Inherited) <> 0
                ' As in .NET, entries that grant or deny nothing (mask 0) are no rules.
                If e.AceType > 1 AndAlso e.AceType <> 5 AndAlso e.AceType <> 6 OrElse e.AccessMask = 0 OrElse If(inherited, Not includeInherited, Not includeExplicit) Then Continue For
                Dim id As IdentityReference = If(targetType Is GetType(SecurityIdentifier), CType(ads.Bind.SidOf(e.Trustee), IdentityReference), New NTAccount(e.Trustee))
                Dim objectType As Guid = If((e.Flags And 1) <> 0, New Guid(e.ObjectType), Guid.Empty)
                rules.AddRule(New ActiveDirectoryAccessRule(id, e.AccessMask, If(e.AceType = 0 OrElse e.AceType = 5, AccessControlType.Allow, AccessControlType.Deny), objectType, inherited))
            Next
            Return rules
        End Function

        ''' <summary>The rule as an ACE, its trustee named as ADSI names it.</summary>
        Private Function Ace(ByVal rule As ActiveDirectoryAccessRule) As ActiveDs.AccessControlEntry
            Dim id = rule.IdentityReference
            Dim typed As Boolean = rule.ObjectType <> Guid.Empty
            Return New ActiveDs.AccessControlEntry() With {
                .Trustee = If(TypeOf id Is SecurityIdentifier, ads.Bind.TrusteeOf(DirectCast(id, SecurityIdentifier)), id.Value), .AccessMask = CInt(rule.ActiveDirectoryRights),
                .AceType = If(rule.AccessControlType = AccessControlType.Allow, 0, 1) + If(typed, 5, 0),
                .Flags = If(typed, 1, 0), .ObjectType = If(typed, rule.ObjectType.ToString("B").ToUpperInvariant(), Nothing)}
        End Function

        ''' <summary>Adds the rule unless the same entry is there: a deny first, an allow before the inherited entries.</summary>
        Public Sub AddAccessRule(ByVal rule As ActiveDirectoryAccessRule)
            Dim a = Ace(rule)
            Dim list = Aces()
            ' Only a rule equal to an entry in every field is skipped here, so a rule that differs
            ' only in its mask becomes a second entry; in .NET, the rule is merged into a matching
            ' entry for the same identity, type and object type.
            If list.Any(Function(x) x.SameAs(a)) Then Return
            list.Insert(If(a.AceType = 1 OrElse a.AceType = 6, 0, list.Where(Function(x) (x.AceFlags And AceFlags.Inherited) = 0).Count()), a)
            ads.MarkChanged("nTSecurityDescriptor")
        End Sub

        Public Sub RemoveAccessRuleSpecific(ByVal rule As ActiveDirectoryAccessRule)
            Dim a = Ace(rule)
            If Aces().RemoveAll(Function(x) x.SameAs(a)) > 0 Then ads.MarkChanged("nTSecurityDescriptor")
        End Sub
    End Class

    Public Class ActiveDirectoryAccessRule
        Inherits ObjectAccessRule

        Public Sub New(ByVal identity As IdentityReference, ByVal adRights As ActiveDirectoryRights, ByVal type As AccessControlType, ByVal objectType As Guid)
            Me.New(identity, CInt(adRights), type, objectType, False)
        End Sub

        Friend Sub New(ByVal identity As IdentityReference, ByVal mask As Integer, ByVal type As AccessControlType, ByVal objectType As Guid, ByVal inherited As Boolean)
            MyBase.New(identity, mask, inherited, InheritanceFlags.None, PropagationFlags.None, objectType, Guid.Empty, type)
        End Sub

        Public ReadOnly Property ActiveDirectoryRights As ActiveDirectoryRights
            Get
                Return CType(AccessMask, ActiveDirectoryRights)
            End Get
        End Property
    End Class

    Namespace ActiveDirectory

        ''' <summary>The domain of the default server (see Ldap.vb): its root entry.</summary>
        Public Class Domain
            Private Sub New()
            End Sub

            Public Shared Function GetCurrentDomain() As Domain
                Return New Domain()
            End Function

            Public Function GetDirectoryEntry() As DirectoryEntry
                Return New DirectoryEntry("LDAP://" & New Binding(Nothing, Nothing, Nothing).Info().DefaultNC)
            End Function
        End Class

    End Namespace

End Namespace
