' Stand-in for WMI's scripting API as reached through GetObject("winmgmts:...") (SWbemServices):
' only the logon-session queries of WMIClass.getWinUser. This machine has one logon session, the
' one the program runs in, and its user is the account running the program.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace WbemScripting

    Public Class SWbemServices
        Private ReadOnly session As New Win32_LogonSession()

        ''' <summary>winmgmts:{...}!\\host\root\cimv2; only this machine answers.</summary>
        Friend Sub New(ByVal moniker As String)
            Dim host As String = moniker.Substring(moniker.IndexOf("\\") + 2).Split("\"c)(0)
            If host <> "." AndAlso host <> "localhost" AndAlso Not host.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
                Throw New COMException("El servidor RPC no está disponible.", &H800706BA)
            End If
        End Sub

        Public Function ExecQuery(ByVal strQuery As String) As Object
            Dim found As New List(Of Object)
            Dim m = Regex.Match(strQuery, "^\s*Select \* from Win32_LogonSession(\s+Where\s+(\w+)\s*=\s*'?([^']*?)'?)?\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                If Not m.Groups(1).Success OrElse CStr(CallByName(session, m.Groups(2).Value, CallType.Get)) = m.Groups(3).Value Then found.Add(session)
                Return found
            End If
            m = Regex.Match(strQuery, "^\s*Associators of \{Win32_LogonSession\.LogonId=""?(\w+)""?\}\s+Where\s+AssocClass\s*=\s*Win32_LoggedOnUser\s+Role\s*=\s*Dependent\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                If m.Groups(1).Value = session.LogonId Then found.Add(New Win32_Account())
                Return found
            End If
            Throw New COMException("Consulta no válida: " & strQuery, &H80041017)
        End Function
    End Class

    Public Class Win32_LogonSession
        Public ReadOnly Property LogonId As String = Process.GetCurrentProcess().SessionId.ToString()
        ''' <summary>2 (interactive): the program runs on a desktop a person signed in to.</summary>
        Public ReadOnly Property LogonType As Integer = 2
    End Class

    Public Class Win32_Account
        Public ReadOnly Property Domain As String = Environment.UserDomainName
        Public ReadOnly Property Name As String = Environment.UserName
    End Class

End Namespace
