' Each public method looks up one domain user account by its logon name and returns one named
' attribute of that account. The methods differ only in how the value is fetched and turned into
' the result type. Every method repeats the same lookup: it binds with the admin account held in
' Settings, searches the whole subtree for a user object whose sAMAccountName matches, and reads
' from the first hit. The readers share no state and can be called in any order, since each builds
' its own directory objects. When one of the listed exception types is caught, it is shown in a
' message box and the method returns whatever its result variable holds; any other exception
' reaches the caller.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.IO
Imports System.Text
Partial Public Class UserClass

    ''' <summary>
    ''' Reads an attribute as Boolean through the entry of the search result. When no account
    ''' matches, or a listed exception is caught, tValue keeps its default of False, so a False
    ''' result alone does not tell an unset flag from a failed read.
    ''' </summary>
    Public Shared Function GetUserPropertyBool(ByVal UserName As String, ByVal UserProperty As String) As Boolean
        ' With no path given, the entry binds to the root of the current domain, so the search
        ' below covers the whole domain.
        Dim tDirectoryEntry As New DirectoryEntry
        tDirectoryEntry.Username = Settings.adminLogon
        tDirectoryEntry.Password = Settings.adminPassword
        ' Secure asks for Windows authentication with the admin name and password instead of a
        ' simple bind, and Delegation lets the server pass those credentials on.
        tDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim tDirectorySearcher As New DirectorySearcher(tDirectoryEntry)
        ' The user name goes through EscapeLdapFilterValue before it is spliced into the filter,
        ' which pairs a single sAMAccountName clause with objectClass=user.
        tDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        tDirectorySearcher.SearchScope = SearchScope.Subtree
        Dim tSearchResult As SearchResult
        ' FindAll may return several entries, but only index 0 is read below, so the first match
        ' wins.
        Dim tSearchResultCollection As SearchResultCollection = tDirectorySearcher.FindAll()

        Dim tValue As Boolean


        If tSearchResultCollection.Count = 0 Then
            MsgBox("")
        Else
            tSearchResult = tSearchResultCollection(0)

            'Obtiene la ruta del usuario a través del objeto DirectoryEntry del objeto SearchResult
            Try
                ' The entry from the search result is bound with the searcher's credentials. The
                ' Object value is converted to Boolean implicitly, and an absent attribute gives
                ' Nothing, which converts to False.
                tValue = tSearchResult.GetDirectoryEntry.Properties(UserProperty).Value
            Catch ex As FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex.Message)
            End Try

        End If

        Return tValue
    End Function


    ''' <summary>
    ''' Reads an attribute as text after explicitly loading that one attribute from the server. It
    ''' returns "" when no account matches or the attribute has no value, and Nothing when a listed
    ''' exception is caught.
    ''' </summary>
    Public Shared Function GetUserPropertyRefresh(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim tDirectoryEntry As New DirectoryEntry
        tDirectoryEntry.Username = Settings.adminLogon
        tDirectoryEntry.Password = Settings.adminPassword
        tDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim tDirectorySearcher As New DirectorySearcher(tDirectoryEntry)
        tDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        tDirectorySearcher.SearchScope = SearchScope.Subtree
        Dim tSearchResultCollection As SearchResultCollection = tDirectorySearcher.FindAll()

        Dim ResultString As String



        ' An unknown user name is not treated as an error here: the method returns "" before any
        ' user entry is bound.
        If tSearchResultCollection.Count = 0 Then
            Return ""
        Else
            'Obtiene la ruta del usuario a través del objeto DirectoryEntry del objeto SearchResult

            Dim objDirectoryEntryUser As New DirectoryEntry(tSearchResultCollection(0).Path)
            ' This entry is built from the path alone, so it binds with the caller's own Windows
            ' identity rather than the admin account. Asking RefreshCache for just this name loads
            ' the attribute even when it is a constructed one that a default property load leaves
            ' out.
            objDirectoryEntryUser.RefreshCache(New String() {UserProperty})

            ' This check runs before ToString, so a missing attribute yields "" instead of a
            ' NullReferenceException.
            If objDirectoryEntryUser.Properties(UserProperty).Value Is Nothing Then
                Return ""
            Else
                Try
                    ResultString = objDirectoryEntryUser.Properties(UserProperty).Value.ToString
                Catch ex As FormatException
                    MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex.Message)
                Catch ex As AccessViolationException
                    MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex.Message)
                Catch ex As ArgumentOutOfRangeException
                    MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex.Message)
                Catch ex As OperationCanceledException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex.Message)
                Catch ex As Data.OperationAbortedException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex.Message)
                Catch ex As OutOfMemoryException
                    MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex.Message)
                Catch ex As FieldAccessException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex.Message)
                Catch ex As MissingFieldException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex.Message)
                End Try
            End If
        End If

        Return ResultString
    End Function
    ''' <summary>
    ''' Returns the last value of an attribute as text, whether the attribute holds one value or
    ''' several. It gives "" when no account matches or the attribute is empty, and Nothing when a
    ''' listed exception is caught.
    ''' </summary>
    Public Shared Function GetUserPropertyOIdentifier(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim ResultString As String

        Dim tDirectoryEntry As New DirectoryEntry
        tDirectoryEntry.Username = Settings.adminLogon
        tDirectoryEntry.Password = Settings.adminPassword
        tDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim tDirectorySearcher As New DirectorySearcher(tDirectoryEntry)
        tDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        tDirectorySearcher.SearchScope = SearchScope.Subtree
        Dim tSearchResultCollection As SearchResultCollection = tDirectorySearcher.FindAll()


        If tSearchResultCollection.Count = 0 Then
            Return ""

        Else

            ' Like the refresh reader, this entry carries no credentials of its own and binds as
            ' the current user.
            Dim objDirectoryEntryUser As New DirectoryEntry(tSearchResultCollection(0).Path)
            Try
                If objDirectoryEntryUser.Properties(UserProperty).Value IsNot Nothing Then


                    Dim tempArray As Object()
                    ' A multi-valued attribute comes back as an Object array. A single value comes
                    ' back as the bare value and is taken as a one-item array.
                    Dim valor As Object = objDirectoryEntryUser.Properties(UserProperty).Value
                    tempArray = If(TypeOf valor Is Object(), valor, New Object() {valor})
                    ' For values {"a", "b", "c"} the array has length 3 and index 2 gives "c". A
                    ' single value "x" is wrapped as {"x"} and index 0 gives "x".
                    ResultString = tempArray(tempArray.Length - 1).ToString()
                Else

                    ' An absent attribute gives "" rather than Nothing, matching the no-account
                    ' case.
                    ResultString = ""
                End If
            Catch ex As FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex.Message)
            End Try

        End If

        Return ResultString 'resultado
    End Function


    ''' <summary>
    ''' Reads a 64-bit large-integer attribute and returns its decimal value as text. It returns ""
    ''' when no account matches and Nothing when a listed exception is caught.
    ''' </summary>
    Public Shared Function GetUserPropertyLargeInterval(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim ResultString As String

        Dim tDirectoryEntry As New DirectoryEntry
        tDirectoryEntry.Username = Settings.adminLogon
        tDirectoryEntry.Password = Settings.adminPassword
        tDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim tDirectorySearcher As New DirectorySearcher(tDirectoryEntry)
        tDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        tDirectorySearcher.SearchScope = SearchScope.Subtree
        Dim tSearchResultCollection As SearchResultCollection = tDirectorySearcher.FindAll()


        If tSearchResultCollection.Count = 0 Then
            Return ""

        Else
            Dim highPart As Int32
            Dim lowpart As Int32

            Dim objDirectoryEntryUser As New DirectoryEntry(tSearchResultCollection(0).Path)
            ' Unlike the other readers, this method binds the user entry with the admin account as
            ' well as the search root.
            objDirectoryEntryUser.Username = Settings.adminLogon
            objDirectoryEntryUser.Password = Settings.adminPassword
            objDirectoryEntryUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Eight bytes hold the two 32-bit halves of the value side by side.
            Dim buffer As Byte() = New Byte(7) {}

            Try

                ' The value arrives as a COM object exposing IADsLargeInteger from the Active DS
                ' type library. An attribute of another type fails this DirectCast with an
                ' InvalidCastException, which is not among the caught types and so goes to the
                ' caller.
                Dim p As ActiveDs.IADsLargeInteger = ((DirectCast(objDirectoryEntryUser.Properties(UserProperty).Value, ActiveDs.IADsLargeInteger)))
                lowpart = p.LowPart
                highPart = p.HighPart

                ' The raw bytes of both halves are copied in, low half at offset 0 and high half
                ' at offset 4, and read back as one Int64. On a little-endian machine such as x86
                ' or x64, this keeps LowPart as an unsigned bit pattern. For HighPart 0 and
                ' LowPart -1 the bytes are FF FF FF FF 00 00 00 00, giving 4294967295, where
                ' adding the signed halves would give -1. HighPart 1 and LowPart 0 give
                ' 4294967296.
                BitConverter.GetBytes(lowpart).CopyTo(buffer, 0)
                BitConverter.GetBytes(highPart).CopyTo(buffer, 4)
                Dim x As Int64 = BitConverter.ToInt64(buffer, 0)
                If objDirectoryEntryUser.Properties(UserProperty).Value IsNot Nothing Then
                    ' The Int64 is converted implicitly to its decimal string.
                    ResultString = x
                Else
                    ResultString = ""
                End If
            Catch ex As FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " & UserProperty & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex.Message)
            End Try

        End If
        Return ResultString
    End Function
    ''' <summary>
    ''' Returns the attribute as it comes from the directory, without conversion: Nothing when it
    ''' has no value, the value itself when it has one, and an Object array when it has several. It
    ''' returns the Integer 0 when no account matches and Nothing when a listed exception is caught,
    ''' so callers have to tell 0 apart from a real value.
    ''' </summary>
    Public Shared Function GetUserPropertyObject(ByVal UserName As String, ByVal UserProperty As String) As Object
        Dim tDirectoryEntry As New DirectoryEntry
        tDirectoryEntry.Username = Settings.adminLogon
        tDirectoryEntry.Password = Settings.adminPassword
        tDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim tDirectorySearcher As New DirectorySearcher(tDirectoryEntry)
        tDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        tDirectorySearcher.SearchScope = SearchScope.Subtree
        Dim tSearchResult As SearchResult
        Dim tSearchResultCollection As SearchResultCollection = tDirectorySearcher.FindAll()

        Dim tValue As Object


        If tSearchResultCollection.Count = 0 Then
            Return 0
        Else
            tSearchResult = tSearchResultCollection(0)

            'Obtiene la ruta del usuario a través del objeto DirectoryEntry del objeto SearchResult
            Try
                ' Reading Value picks one of the shapes described above, and nothing here unwraps
                ' an array, so a multi-valued attribute reaches the caller as Object().
                tValue = tSearchResult.GetDirectoryEntry.Properties(UserProperty).Value
            Catch ex As FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex.Message)
            End Try

        End If

        Return tValue
    End Function
End Class
