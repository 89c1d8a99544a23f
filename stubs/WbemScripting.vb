' Stand-in for the WMI scripting library (WbemScripting.SWbemLocator, wbemdisp.dll) and the registry
' provider StdRegProv it reaches on a remote host: the members AdminTool calls late-bound. Each host
' of the host world (see HostWorld.vb) keeps its registry values in its own file, \\HOST\Registro.txt,
' one value a line: key, name, type (REG_DWORD or REG_SZ) and data, separated by tabs. As in WMI,
' the methods return 0 on success or an error code, and a value that is not there is read as Null.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

Namespace WbemScripting

    <ProgId("WbemScripting.SWbemLocator")>
    Public Class SWbemLocator
        ''' <summary>Connects to a host; one that is not in the host world does not answer.</summary>
        Public Function ConnectServer(ByVal strServer As String, ByVal strNamespace As String, ByVal strUser As String, ByVal strPassword As String) As SWbemServicesEx
            Dim folder As String = HostWorld.HostFolder(strServer)
            If folder Is Nothing Then Throw New COMException("El servidor RPC no está disponible. (" & strServer & ")", &H800706BA)
            Return New SWbemServicesEx(folder)
        End Function
    End Class

    ''' <summary>The connection ConnectServer gives (WMI's SWbemServicesEx, an SWbemServices).</summary>
    Public Class SWbemServicesEx
        Private ReadOnly folder As String

        Friend Sub New(ByVal folder As String)
            Me.folder = folder
        End Sub

        Public Function [Get](ByVal strObjectPath As String) As Object
            If String.Equals(strObjectPath, "StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New StdRegProv(folder & "Registro.txt")
            Throw New COMException("No encontrado: " & strObjectPath, &H80041002)
        End Function
    End Class

    Public Class StdRegProv
        Private Const ERROR_FILE_NOT_FOUND As Integer = 2
        Private ReadOnly file As String

        Friend Sub New(ByVal file As String)
            Me.file = file
        End Sub

        Public Function GetDWORDValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef uValue As Object) As Integer
            Dim data As String = Read(hDefKey, sSubKeyName, sValueName, "REG_DWORD")
            If data Is Nothing Then uValue = DBNull.Value : Return ERROR_FILE_NOT_FOUND
            uValue = CInt(data)
            Return 0
        End Function

        Public Function GetStringValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef sValue As Object) As Integer
            Dim data As String = Read(hDefKey, sSubKeyName, sValueName, "REG_SZ")
            If data Is Nothing Then sValue = DBNull.Value : Return ERROR_FILE_NOT_FOUND
            sValue = data
            Return 0
        End Function

        Public Function SetDWORDValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByVal uValue As Integer) As Integer
            Write(hDefKey, sSubKeyName, sValueName, "REG_DWORD", uValue.ToString())
            Return 0
        End Function

        Public Function SetStringValue(ByVal hDefKey As Integer, ByVal sSubKeyName As String, ByVal sValueName As String, ByVal sValue As String) As Integer
            Write(hDefKey, sSubKeyName, sValueName, "REG_SZ", sValue)
            Return 0
        End Function

        ''' <summary>The full key as regedit names it, e.g. HKEY_CURRENT_USER\SOFTWARE\...</summary>
        Private Shared Function KeyName(ByVal hDefKey As Integer, ByVal subKey As String) As String
            Dim hive As String
            Select Case hDefKey
                Case &H80000001 : hive = "HKEY_CURRENT_USER"
                Case &H80000002 : hive = "HKEY_LOCAL_MACHINE"
                Case Else : hive = "HKEY_" & Hex(hDefKey)
            End Select
            Return hive & "\" & subKey
        End Function

        ''' <summary>The data of a value of that type, or Nothing when there is none.</summary>
        Private Function Read(ByVal hDefKey As Integer, ByVal subKey As String, ByVal name As String, ByVal kind As String) As String
            If Not IO.File.Exists(file) Then Return Nothing
            Dim key As String = KeyName(hDefKey, subKey)
            For Each line As String In IO.File.ReadAllLines(file)
                Dim f As String() = line.Split(New Char() {ControlChars.Tab}, 4)
                If f.Length = 4 AndAlso String.Equals(f(0), key, StringComparison.OrdinalIgnoreCase) AndAlso
                        String.Equals(f(1), name, StringComparison.OrdinalIgnoreCase) AndAlso f(2) = kind Then Return f(3)
            Next
            Return Nothing
        End Function

        ''' <summary>Sets the value, replacing any value of that name in the key.</summary>
        Private Sub Write(ByVal hDefKey As Integer, ByVal subKey As String, ByVal name As String, ByVal kind As String, ByVal data As String)
            Dim key As String = KeyName(hDefKey, subKey)
            Dim lines As New List(Of String)
            If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))
            lines.RemoveAll(Function(l) l.StartsWith(key & ControlChars.Tab & name & ControlChars.Tab, StringComparison.OrdinalIgnoreCase))
            lines.Add(key & ControlChars.Tab & name & ControlChars.Tab & kind & ControlChars.Tab & data)
            IO.File.WriteAllLines(file, lines)
        End Sub
    End Class

End Namespace
