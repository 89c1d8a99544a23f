' Stand-in for the network between AdminTool and the Windows hosts it manages (file servers, PCs):
' the host world of stubs/domain, one folder per host reached as \\HOST (the Linux path /HOST under
' MONO_IOMAP=all). A host without a folder is unreachable, like a machine that is off.
Imports System.IO

Friend Module HostWorld

    ''' <summary>The folder of the host as \\HOST\ (Mono takes \\HOST alone for a malformed UNC
    ''' path), or Nothing when the host is not reachable. Names match with their case, as on Linux.</summary>
    Friend Function HostFolder(ByVal host As String) As String
        If String.IsNullOrEmpty(host) OrElse host.Trim(".".ToCharArray()) = "" OrElse host.IndexOfAny("\/".ToCharArray()) >= 0 Then Return Nothing
        Dim folder As String = "\\" & host & "\"
        If Directory.Exists(folder) Then Return folder
        Return Nothing
    End Function

End Module
