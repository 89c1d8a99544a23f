' Stand-in for Scripting.FileSystemObject (the Windows Script Runtime, scrrun.dll): the members
' AdminTool calls (OpenTextFile for reading, GetFolder with Attributes and SubFolders), handed on
' to System.IO.
Imports System.Collections
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ''' <summary>Opens a text file; mode 1 (ForReading) is the only one the program uses.</summary>
        Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As Integer = 1) As TextStream
            Return New TextStream(New StreamReader(FileName, System.Text.Encoding.Default, True))
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            Dim d As New DirectoryInfo(FolderPath)
            If Not d.Exists Then Throw New DirectoryNotFoundException("No se encuentra la ruta de acceso: " & FolderPath)
            Return New Folder(d)
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly reader As StreamReader

        Friend Sub New(ByVal reader As StreamReader)
            Me.reader = reader
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return reader.Peek() < 0
            End Get
        End Property

        Public Function ReadLine() As String
            Return reader.ReadLine()
        End Function

        Public Sub Close()
            reader.Close()
        End Sub
    End Class

    Public Class Folder
        Private ReadOnly dir As DirectoryInfo

        Friend Sub New(ByVal dir As DirectoryInfo)
            Me.dir = dir
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return dir.Name
            End Get
        End Property

        ''' <summary>The folder's attribute bits as Windows numbers them (16 = directory).</summary>
        Public ReadOnly Property Attributes As Integer
            Get
                Return CInt(dir.Attributes) And &HFFFF
            End Get
        End Property

        Public ReadOnly Property SubFolders As Folders
            Get
                Return New Folders(dir.GetDirectories())
            End Get
        End Property
    End Class

    Public Class Folders
        Implements IEnumerable
        Private ReadOnly items As Folder()

        ''' <summary>In name order, as NTFS lists a folder (Linux lists it in no order).</summary>
        Friend Sub New(ByVal dirs As DirectoryInfo())
            Array.Sort(dirs, Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))
            items = Array.ConvertAll(dirs, Function(d) New Folder(d))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Length
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

End Namespace
