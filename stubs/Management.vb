' Stand-in for System.Management (WMI from .NET; Mono's own throws NotImplementedException): the
' members AdminTool calls to list a host's shared folders. `SELECT * FROM Win32_Share` on \\HOST
' lists the folders in that host's folder of the host world (see HostWorld.vb); a host without a
' folder is unreachable and the connection fails with a ManagementException.
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Enum ImpersonationLevel
        Impersonate = 3
    End Enum

    Public Class ConnectionOptions
        Public Property Username As String
        Public Property Password As String
        Public Property Impersonation As ImpersonationLevel
    End Class

    Public Class ManagementException
        Inherits SystemException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A WMI namespace on a host, named as \\HOST\root\cimv2.</summary>
    Public Class ManagementScope
        Private ReadOnly path As String
        Private ReadOnly options As ConnectionOptions
        Friend Folder As String

        ''' <summary>
        ''' The options are stored but never read, so any user name and password connect; real WMI
        ''' checks them on the remote host.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
            Me.path = path
            Me.options = options
        End Sub

        Public Sub Connect()
            Dim m As Match = Regex.Match(path, "^\\\\([^\\]+)\\(.+)$")
            If Not m.Success Then Throw New ManagementException("Ruta de acceso no válida: " & path)
            If Not String.Equals(m.Groups(2).Value, "root\cimv2", StringComparison.OrdinalIgnoreCase) Then
                Throw New ManagementException("Espacio de nombres no válido: " & m.Groups(2).Value)
            End If
            Dim f As String = HostWorld.HostFolder(m.Groups(1).Value)
            ' An unreachable host fails with ManagementException here; real System.Management
            ' reports an unavailable RPC server as a COMException.
            If f Is Nothing Then Throw New ManagementException("El servidor RPC no está disponible. (" & m.Groups(1).Value & ")")
            Folder = f
        End Sub
    End Class

    Public Class ObjectQuery
        Friend ReadOnly QueryString As String

        Public Sub New(ByVal query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly scope As ManagementScope
        Private ReadOnly query As ObjectQuery

        Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
            Me.scope = scope
            Me.query = query
        End Sub

        ''' <summary>Runs the query; Win32_Share is the one class this host world knows.</summary>
        Public Function [Get]() As ManagementObjectCollection
            ' Only SELECT * FROM a class is accepted, with no WHERE clause or property list, both
            ' of which real WQL allows.
            Dim m As Match = Regex.Match(query.QueryString, "^\s*SELECT\s+\*\s+FROM\s+(\w+)\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ManagementException("Consulta no válida: " & query.QueryString)
            If Not String.Equals(m.Groups(1).Value, "Win32_Share", StringComparison.OrdinalIgnoreCase) Then
                Throw New ManagementException("Clase no válida: " & m.Groups(1).Value)
            End If
            If scope.Folder Is Nothing Then scope.Connect()
            Dim shares As New List(Of ManagementObject)
            Dim folders As String() = Directory.GetDirectories(scope.Folder)
            Array.Sort(folders, StringComparer.OrdinalIgnoreCase)
            For Each d As String In folders
                Dim share As New ManagementObject
                share.Properties("Name") = Path.GetFileName(d)
                shares.Add(share)
            Next
            Return New ManagementObjectCollection(shares)
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable
        Private ReadOnly items As List(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            Me.items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            If Not Properties.ContainsKey(propertyName) Then Throw New ManagementException("No se encuentra la propiedad " & propertyName)
            Return Properties(propertyName)
        End Function
    End Class

End Namespace
