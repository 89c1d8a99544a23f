' Reads integer attributes and group names of a domain user account, binding with the adminLogon
' and adminPassword credentials pulled in from Settings. Each public lookup first finds the user
' by sAMAccountName under the default naming context, then opens a fresh DirectoryEntry on the
' first hit's Path and reads from it. GetUserPropertyInt hands the raw attribute value to
' GetInt64FromLargeInteger, and GetUserGroups calls GetPrimaryGroup to fill slot 0 of its result.
' Caught errors are shown in a MsgBox and the method falls through to a default value, so callers
' get 0, -1, an empty array or Nothing rather than an exception.
Imports WindowsApplication1.Settings
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Runtime
Imports System.Text
Imports System.Linq

Partial Public Class UserClass
    ''' <summary>
    ''' Returns a large-integer user attribute as Int64; 0 comes back both when no user matches and
    ''' when one of the caught exceptions occurs, so callers cannot tell those cases apart by the
    ''' value.
    ''' </summary>
    Public Shared Function GetUserPropertyInt(ByVal UserName As String, ByVal UserProperty As String) As Int64
        Dim myDirectoryEntry As New DirectoryEntry
        myDirectoryEntry.Username = adminLogon
        myDirectoryEntry.Password = adminPassword
        ' A DirectoryEntry with no path binds to the default naming context of the domain, so the
        ' search below covers the whole domain under these credentials.
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry) 'buscador
        ' The user name goes through EscapeLdapFilterValue before being spliced into the filter
        ' string, and the filter also requires objectClass=user.
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))" ' le decimos que busque en el objectClass=user, sAMAccountName= username, si lo encuentra
        mySearcher.SearchScope = SearchScope.Subtree
        ' FindAll is used even though only the first result is read, and the collection must be
        ' disposed on every path out of the method.
        Dim Resultlist As SearchResultCollection = mySearcher.FindAll

        'si la lista no tiene items
        If Resultlist.Count = 0 Then
            ' The result collection, searcher and root entry are disposed before returning 0, so
            ' the early exit releases the same objects as the normal path.
            Resultlist.Dispose()
            mySearcher.Dispose()
            myDirectoryEntry.Dispose()
            Return 0
        End If

        '----------------------------------------------

        Dim userentry As DirectoryEntry = New DirectoryEntry(Resultlist.Item(0).Path) 'buscamos el usuario autorizado
        ' The search objects can be released here because only the Path string of the first hit is
        ' kept; userentry is a separate object disposed in the Finally block.
        Resultlist.Dispose()
        mySearcher.Dispose()
        myDirectoryEntry.Dispose()

        ' The new entry does not inherit credentials from the search root, so the admin
        ' credentials and authentication flags are set again before any property is read.
        userentry.Username = adminLogon
        userentry.Password = adminPassword
        userentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation 'tipo delegar usuario

        'Lo obtenemos en el control de errores
        Dim bInteger As Int64
        Try
            ' RefreshCache loads only the named attribute, which makes it available in Properties
            ' even when a plain cache fill would not return it.
            userentry.RefreshCache(New String() {UserProperty})
            Dim userProps As Object
            userProps = userentry.Properties(UserProperty).Value
            ' Value is passed on as a raw COM object; the conversion to Int64 happens in
            ' GetInt64FromLargeInteger.
            bInteger = GetInt64FromLargeInteger(userProps)
        Catch ex1 As FormatException
            ' Only the listed exception types are caught and reported; any other exception, such
            ' as a COM or cast error, propagates to the caller after the Finally block runs.
            MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " + UserProperty + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " + UserProperty + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserProperty + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + UserProperty + ex4.Message)
        Catch ex5 As System.Data.OperationAbortedException
            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + UserProperty + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " + UserProperty + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " + UserProperty + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " + UserProperty + ex8.Message)
        Finally
            ' Runs on both the success and the error path, so userentry is always released once it
            ' has been created.
            userentry.Dispose()
        End Try

        ' If an exception was caught, bInteger still holds its default of 0.
        Return bInteger

    End Function

    ''' <summary>
    ''' Returns a plain Integer user attribute, with -1 and a message when no user matches and 0
    ''' when a caught exception occurs.
    ''' </summary>
    Public Shared Function GetUserPropertyInteger(ByVal UserName As String, ByVal UserProperty As String) As Integer
        Dim myDirectoryEntry As New DirectoryEntry
        myDirectoryEntry.Username = adminLogon
        myDirectoryEntry.Password = adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry) 'buscador
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))" ' le decimos que busque en el objectClass=user, sAMAccountName= username, si lo encuentra
        mySearcher.SearchScope = SearchScope.Subtree
        Dim Resultlist As SearchResultCollection = mySearcher.FindAll

        'si la lista no tiene items
        If Resultlist.Count = 0 Then
            Resultlist.Dispose()
            mySearcher.Dispose()
            myDirectoryEntry.Dispose()
            MsgBox("No hay Datos obteniendo dato")
            ' The -1 sentinel distinguishes "user not found" from the 0 returned after a caught
            ' error.
            Return -1
        End If

        '----------------------------------------------

        Dim userentry As DirectoryEntry = New DirectoryEntry(Resultlist.Item(0).Path) 'buscamos el usuario autorizado
        ' Unlike GetUserPropertyInt, no credentials are set on userentry, so this bind and read
        ' use the identity of the running process.
        Resultlist.Dispose()
        mySearcher.Dispose()
        myDirectoryEntry.Dispose()

        'Lo obtenemos en el control de errores
        Dim bInteger As Integer
        Try
            ' CInt turns an empty attribute (Value is Nothing) into 0; a numeric string such as
            ' "512" converts to 512.
            bInteger = CInt(userentry.Properties(UserProperty).Value)

        Catch ex1 As FormatException
            MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " + UserProperty + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " + UserProperty + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserProperty + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + UserProperty + ex4.Message)
        Catch ex5 As System.Data.OperationAbortedException
            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + UserProperty + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " + UserProperty + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al acceder al atributo del usuario, Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " + UserProperty + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " + UserProperty + ex8.Message)
        Finally
            userentry.Dispose()
        End Try

        ' Holds the converted value, or 0 if a listed exception was caught.
        Return bInteger

    End Function


    ''' <summary>
    ''' Returns the user's groups as sAMAccountName strings with the primary group first; an empty
    ''' array means no user matched, and Nothing means a listed exception was caught.
    ''' </summary>
    Public Shared Function GetUserGroups(ByVal UserName As String) As String()


        'Nos conectamos al dominio y recuperamos los datos del usuario
        Dim myDirectoryEntry As New DirectoryEntry
        myDirectoryEntry.Username = adminLogon
        myDirectoryEntry.Password = adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher(myDirectoryEntry) 'buscador
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))" ' le decimos que busque en el objectClass=user, sAMAccountName= username, si lo encuentra
        mySearcher.SearchScope = SearchScope.Subtree
        Dim Resultlist As SearchResultCollection = mySearcher.FindAll
        If Resultlist.Count = 0 Then
            Resultlist.Dispose()
            mySearcher.Dispose()
            myDirectoryEntry.Dispose()
            ' An empty array is returned, not Nothing, so callers can loop over the result without
            ' a null check in the not-found case.
            Return New String() {}
        End If

        Dim userentry As DirectoryEntry = New DirectoryEntry(Resultlist.Item(0).Path) 'buscamos el usuario autorizado
        Resultlist.Dispose()
        mySearcher.Dispose()
        myDirectoryEntry.Dispose()

        ' The user's distinguishedName is needed because the member attribute of a group stores
        ' members by DN, not by account name.
        Dim mydistinguishedName As String


        'distinguishedName
        mydistinguishedName = userentry.Properties("distinguishedName").Value.ToString


        Dim mySearcher2 As DirectorySearcher
        Dim userEntryGroup As DirectoryEntry
        Dim userGroups() As String
        Dim Contador1 As Integer
        Try
            'Define the search scope of group
            userEntryGroup = New DirectoryEntry()
            userEntryGroup.Username = adminLogon
            userEntryGroup.Password = adminPassword
            userEntryGroup.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Establecemos el buscador de grupos
            mySearcher2 = New DirectorySearcher(userEntryGroup)
            ' Matches groups whose member attribute contains this exact DN, so only direct
            ' memberships are found, not groups reached through nested groups.
            mySearcher2.Filter = "(&(objectClass=group) (member=" + EscapeLdapFilterValue(mydistinguishedName) + "))" 'buscamos los grupos que su miembro sea nuestro usuario
            mySearcher2.SearchScope = SearchScope.Subtree

            'Recuperamos los grupos, obtenemos nombre de grupos
            'Recogemos los grupos
            Dim Resultlist2 As SearchResultCollection
            Resultlist2 = mySearcher2.FindAll
            ' ReDim with upper bound Count makes Count+1 slots; for example, 3 matching groups
            ' give indices 0 to 3, with index 0 reserved for the primary group.
            ReDim userGroups(Resultlist2.Count)
            ' In Active Directory the primary group does not list the user in its member
            ' attribute, so it is resolved separately from primaryGroupID through GetPrimaryGroup.
            userGroups(0) = GetPrimaryGroup(userentry.Properties("primaryGroupID").Value.ToString, mydistinguishedName)

            ' Start writing at 1 so the search results fill indices 1..Count without overwriting
            ' the primary group in slot 0.
            Contador1 = 1 'La matriz de grupos se abre +1 para el primarygroup el cual está en el valor cero.

            ' Each result is reopened by its Path to read sAMAccountName, and each temporary entry
            ' is disposed inside the loop.
            For Each sr As SearchResult In Resultlist2
                Dim gEntry As DirectoryEntry = New DirectoryEntry(sr.Path)
                userGroups(Contador1) = gEntry.Properties("sAMAccountName").Value.ToString
                gEntry.Dispose()
                Contador1 = Contador1 + 1
            Next
            Resultlist2.Dispose()
            ' The Finally block still runs after this Return, disposing userentry, the group
            ' searcher and its root entry.
            Return userGroups

        Catch ex1 As FormatException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error de formato del dato al obtener los grupos de  " + UserName + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, No tienes permisos para acceder a los grupos de " + UserName + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserName + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se está intentando obtener datos involucrado en una operación cancelada " + UserName + ex4.Message)
        Catch ex5 As System.Data.OperationAbortedException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se está intentando obtener datos involucrado en una operación abortada " + UserName + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, La memoria está totalmente ocupada " + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error al acceder a al ubicación física de los grupos de " + UserName + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error al acceder a al ubicación física de los grupos de " + UserName + ", no existe " + ex8.Message)
        Finally
            ' mySearcher2 and userEntryGroup start out as Nothing, so the checks cover an
            ' exception thrown before they are assigned.
            userentry.Dispose()
            If mySearcher2 IsNot Nothing Then mySearcher2.Dispose()
            If userEntryGroup IsNot Nothing Then userEntryGroup.Dispose()
        End Try

        ' Reached only after a caught exception, which makes Nothing the error result, distinct
        ' from the empty array used when no user is found.
        Return Nothing

    End Function

    ''' <summary>
    ''' Resolves a primary group ID (the relative ID in token) to the group's sAMAccountName by
    ''' building the full group SID and searching for it; it returns "" when nothing matches and
    ''' Nothing after a caught exception.
    ''' </summary>
    Public Shared Function GetPrimaryGroup(ByVal token As String, ByVal Miembro As String) As String
        Dim xUserPrimaryGroup As String = Nothing

        Try
            Dim myDirectoryEntryp2 As New DirectoryEntry
            myDirectoryEntryp2.Username = adminLogon
            myDirectoryEntryp2.Password = adminPassword
            myDirectoryEntryp2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The domain SID is read from the domain of the current security context, while the
            ' objectSid search itself binds with the admin credentials on myDirectoryEntryp2.
            Using de As DirectoryEntry = ActiveDirectory.Domain.GetCurrentDomain().GetDirectoryEntry()

                Dim sid As SecurityIdentifier
                ' Appends the RID to the domain SID string to form the group SID; for a domain SID
                ' string D and token "1105" the result is D-1105, parsed back into a
                ' SecurityIdentifier.
                sid = New SecurityIdentifier(New SecurityIdentifier(CType(de.Properties("objectSid").Value, Byte()), 0).ToString + "-" + token)
                Dim hexBuilder As New StringBuilder
                Dim ba As Byte()
                ReDim ba(sid.BinaryLength - 1)
                ' objectSid is stored as binary, so the SID is written out in its binary form to
                ' build a byte-by-byte filter value.
                sid.GetBinaryForm(ba, 0)
                For c = 0 To ba.Length - 1
                    ' Each byte becomes a backslash followed by two hex digits; Hex(5) gives "5",
                    ' padded to "05", producing \05, so every byte is matched literally in the
                    ' LDAP filter.
                    hexBuilder.Append("\" & Hex(ba(c)).PadLeft(2, "0"c))
                Next
                Dim mySearcherP2 As New DirectorySearcher(myDirectoryEntryp2)
                ' No objectClass is added to the filter because an objectSid value identifies a
                ' single object.
                mySearcherP2.Filter = "(objectSid=" + hexBuilder.ToString + ")"
                Dim Resultlist2 As SearchResult
                ' FindOne returns Nothing when no object has that SID, which leads to the ""
                ' branch below.
                Resultlist2 = mySearcherP2.FindOne
                If Not Resultlist2 Is Nothing Then
                    Dim gEntry As DirectoryEntry = New DirectoryEntry(Resultlist2.Path)
                    xUserPrimaryGroup = gEntry.Properties("sAMAccountName").Value.ToString
                    gEntry.Dispose()
                Else
                    MsgBox("No encuentro grupo primario")
                    ' An empty string, not Nothing, marks "no primary group found", so
                    ' GetUserGroups still places a string in slot 0.
                    xUserPrimaryGroup = ""
                End If
                mySearcherP2.Dispose()

            End Using
            myDirectoryEntryp2.Dispose()
            '---------------------------------
        Catch ex1 As FormatException
            MsgBox("Error al acceder a los gruposprimario del usuario, Error de formato del dato a obtener en primaryGroupToken " + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al acceder a los gruposprimario del usuario, No tienes permisos para acceder a este dato de primaryGroupToken " + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al acceder a los gruposprimario del usuario, Se ha intentado obtener un dato con un índice fuera de rango en primaryGroupToken " + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al acceder a los gruposprimario del usuario, Se está intentando obtener un dato involucrado en una operación cancelada primaryGroupToken " + ex4.Message)
        Catch ex5 As System.Data.OperationAbortedException
            MsgBox("Error al acceder a los gruposprimario del usuario, Se está intentando obtener un dato involucrado en una operación abortada primaryGroupToken " + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al acceder a los gruposprimario del usuario, La memoria está totalmente ocupada " + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al acceder a los gruposprimario del usuario, Error al acceder a al ubicación física del dato primaryGroupToken " + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al acceder a los gruposprimario del usuario, Error al acceder a al ubicación física del dato, no existe " + ex8.Message)
        End Try
        ' Remains Nothing if one of the listed exceptions was caught before either branch assigned
        ' it.
        Return xUserPrimaryGroup
    End Function

    ''' <summary>
    ''' Converts an ADSI large-integer COM object into Int64 by joining its two 32-bit halves.
    ''' </summary>
    Public Shared Function GetInt64FromLargeInteger(ByVal largeInteger As Object) As Int64
        Dim HighPart As Int32
        Dim LowPart As Int32
        Dim bValue As Int64
        Dim buf() As Byte = New Byte(7) {}
        ' The cast and both part reads happen before the Try, so a value that is not an
        ' IADsLargeInteger, or Nothing, throws straight to the caller instead of reaching the
        ' message boxes.
        Dim li As ActiveDs.IADsLargeInteger = CType(largeInteger, ActiveDs.IADsLargeInteger)
        LowPart = li.LowPart()
        HighPart = li.HighPart()
        Try
            ' Copying raw bytes keeps LowPart unsigned; adding HighPart shifted left by 32 to a
            ' negative LowPart would sign-extend it and give a wrong value.
            BitConverter.GetBytes(LowPart).CopyTo(buf, 0)
            BitConverter.GetBytes(HighPart).CopyTo(buf, 4)
            ' With HighPart = 1 and LowPart = -1, the buffer reads FF FF FF FF 01 00 00 00 and on
            ' a little-endian machine yields 8589934591, which is 2^33 - 1.
            bValue = BitConverter.ToInt64(buf, 0)
        Catch ex1 As FormatException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error de formato del dato a obtener en el large integer " + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, No tienes permisos para acceder a este dato en el large integer " + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + ex4.Message)
        Catch ex5 As System.Data.OperationAbortedException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, La memoria está totalmente ocupada " + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error al acceder a al ubicación física del dato en el large integer " + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error al acceder a al ubicación física del dato, no existe " + ex8.Message)
        End Try

        ' Still 0 if one of the listed exceptions was caught during the byte conversion.
        Return bValue

    End Function


    ''' <summary>
    ''' Sets a new password through the ADSI SetPassword method on the given entry; unlike the other
    ''' members it is a private instance method, so Shared code in this class cannot call it without
    ''' an instance.
    ''' </summary>
    Private Sub SetPassword(ByVal dEntry As DirectoryEntry, ByVal sPassword As String)
        Dim oPassword() As Object = {sPassword}
        dEntry.Invoke("SetPassword", oPassword)
        ' CommitChanges is called after Invoke so that any pending cached changes on the entry are
        ' written as well.
        dEntry.CommitChanges()
    End Sub
End Class

''''Aquí termina
