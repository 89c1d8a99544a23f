' Looks up and changes computer objects in Active Directory through System.DirectoryServices, and
' reports failures to the user with MsgBox. Most methods search the whole domain for one computer
' by sAMAccountName. They take the first match's path and bind a new DirectoryEntry to it to read
' or write attributes. Lookups and writes bind with Settings.adminLogon and
' Settings.adminPassword, using Secure and Delegation authentication. Each method runs on its own,
' and the only state they share is those settings. When a listed exception is caught, a message is
' shown and a function returns its type's default value.
Partial Public Class GenericClass


    ''' <summary>
    ''' Returns True when at least one computer object's cn equals ComputerName. On a caught error
    ''' it shows a message and returns False.
    ''' </summary>
    Public Shared Function ComputerExists(ByVal ComputerName As String) As Boolean

        Try

            Dim Result As Boolean

            ' A DirectoryEntry with no path lets the searcher start at the default domain root, so
            ' every container in the domain is searched with the admin credentials.
            Dim myDe As New DirectoryServices.DirectoryEntry
            myDe.Username = Settings.adminLogon
            myDe.Password = Settings.adminPassword
            myDe.AuthenticationType = DirectoryServices.AuthenticationTypes.Delegation Or DirectoryServices.AuthenticationTypes.Secure

            Dim dsFinder As New DirectoryServices.DirectorySearcher

            dsFinder.SearchRoot = myDe
            ' Unlike the other lookups here, this filter matches cn rather than sAMAccountName, so
            ' the name is compared with the object's common name. The value is escaped so
            ' characters such as parentheses or asterisks cannot change the filter.
            dsFinder.Filter = "(&(objectClass=computer) (cn=" & EscapeLdapFilterValue(ComputerName) & "))"

            'se crea un objeto que contiene el resultado de la búsqueda
            Dim colResults As DirectoryServices.SearchResultCollection

            'se filtra por los objetos.
            colResults = dsFinder.FindAll()
            ' The Finally block releases the result collection, the searcher and the root entry
            ' even if reading Count throws.
            Try
                Result = colResults.Count > 0
            Finally
                colResults.Dispose()
                dsFinder.Dispose()
                myDe.Dispose()
            End Try
            ' Exit Function returns the implicit return value, which is still the Boolean default,
            ' False.
            If Not Result Then
                Result = False
                Exit Function
            End If

            Result = True

            Return Result

        Catch ex As FormatException
            ' Each listed exception shows a message, and the function then ends with False.
            ' Exception types not listed here are not caught and reach the caller.
            MsgBox("Error al saber si el equipo existe, Error de formato del acceso al directorio activo  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al saber si el equipo existe, No tienes permisos para acceder al directorio activo" & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al saber si el equipo existe, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al saber si el equipo existe, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al saber si el equipo existe, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al saber si el equipo existe, La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al saber si el equipo existe, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Writes Datos as the single value of attribute CProperty on the computer whose sAMAccountName
    ''' is CName. If no computer matches, it shows a message and writes nothing.
    ''' </summary>
    Public Shared Sub SetComputerProperty(ByVal CName As String, ByVal CProperty As String, ByVal Datos As String)

        Dim myDe As New DirectoryServices.DirectoryEntry

        ' No credentials are set on myDe, so the search runs under the process's own identity.
        ' Only the entry bound at the found path uses the admin account for the write.
        Dim SRC As New DirectoryServices.DirectorySearcher(myDe)
        SRC.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(CName) & "))"
        SRC.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim RESC As DirectoryServices.SearchResultCollection
        RESC = SRC.FindAll

        If RESC.Count = 0 Then
            MsgBox("Error cargando" & CProperty)
        Else

            ' When several objects match, the first result is taken.
            Dim de As New DirectoryServices.DirectoryEntry(RESC.Item(0).Path)
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

            ' Setting Value replaces every existing value of the attribute. The change stays in
            ' the entry's local cache until CommitChanges sends it.
            de.Properties.Item(CProperty).Value = Datos

            Try

                ' Only the three exception types below are caught. Any other error from the commit
                ' reaches the caller.
                de.CommitChanges()

            Catch ex As NullReferenceException
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & CProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("Error de formato del dato a introducir en  " & CProperty & ex.Message)
            Catch ex As UnauthorizedAccessException
                MsgBox("No tienes permisos para asignar este dato a " & CProperty & ex.Message)
            End Try
        End If


    End Sub


    ''' <summary>
    ''' Parses 32 hex characters from Datos into a GUID and writes its bytes as the binary value of
    ''' attribute CProperty on the computer named CName.
    ''' </summary>
    Public Shared Sub SetComputerPropertyHex(ByVal CName As String, ByVal CProperty As String, ByVal Datos As String)

        Dim myDe As New DirectoryServices.DirectoryEntry

        Dim SRC As New DirectoryServices.DirectorySearcher(myDe)
        SRC.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(CName) & "))"
        SRC.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim RESC As DirectoryServices.SearchResultCollection
        RESC = SRC.FindAll

        If RESC.Count = 0 Then
            MsgBox("Error cargando" & CProperty)
        Else

            'Debemos obtener los datos un valor binario 
            Dim guidy As Guid

            ' The first 32 characters are cut into 8-4-4-4-12 groups inside parentheses, a form
            ' the Guid constructor accepts. For example, "00112233445566778899aabbccddeeff"
            ' becomes "(00112233-4455-6677-8899-aabbccddeeff)". Characters after the 32nd are
            ' ignored.
            Dim strGuid As String = "("
            For i = 0 To 7
                strGuid += Datos(i)
            Next
            strGuid += "-"
            For i = 8 To 11
                strGuid += Datos(i)
            Next
            strGuid += "-"
            For i = 12 To 15
                strGuid += Datos(i)
            Next
            strGuid += "-"
            For i = 16 To 19
                strGuid += Datos(i)
            Next
            strGuid += "-"
            For i = 20 To 31
                strGuid += Datos(i)
            Next
            strGuid += ")"

            ' A string shorter than 32 characters fails in the indexing above, and non-hex
            ' characters make this constructor throw FormatException. Both happen outside the Try,
            ' so they reach the caller.
            guidy = New Guid(strGuid)


            Dim de As New DirectoryServices.DirectoryEntry(RESC.Item(0).Path)
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

            ' Only this one attribute is loaded into the cache before it is replaced, so other
            ' attributes are not fetched.
            de.RefreshCache(New String() {CProperty})
            ' ToByteArray stores the first three groups little-endian, so the bytes written differ
            ' in order from the hex text in Datos. Assigning Value replaces any current values,
            ' so the commit keeps only this one.
            de.Properties(CProperty).Value = guidy.ToByteArray()


            Try

                de.CommitChanges()

            Catch ex As NullReferenceException
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & CProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("Error de formato del dato a introducir en  " & CProperty & ex.Message)
            Catch ex As UnauthorizedAccessException
                MsgBox("No tienes permisos para asignar este dato a " & CProperty & ex.Message)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Returns the sAMAccountName of every group that lists the computer named Name in its member
    ''' attribute. It does this in two searches: one resolves the computer's distinguishedName, and
    ''' the other finds the groups holding that exact value.
    ''' </summary>
    Public Shared Function GetComputerGroups(ByVal Name As String) As List(Of String)

        Try

            Dim myDeo As New DirectoryServices.DirectoryEntry
            myDeo.Username = Settings.adminLogon
            myDeo.Password = Settings.adminPassword
            myDeo.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation


            Dim srco As New DirectoryServices.DirectorySearcher(myDeo)
            srco.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"
            srco.SearchScope = DirectoryServices.SearchScope.Subtree

            Dim resco As DirectoryServices.SearchResultCollection
            resco = srco.FindAll

            Dim DisName As String

            ' Item(0) is read without checking Count, so the method expects at least one computer
            ' to match Name.
            Dim deu As New DirectoryServices.DirectoryEntry(resco.Item(0).Path)
            DisName = deu.Properties("distinguishedName").Value.ToString
            deu.Dispose()
            resco.Dispose()

            '********************************************************************************************

            Dim myDe As New DirectoryServices.DirectoryEntry
            myDe.Username = Settings.adminLogon
            myDe.Password = Settings.adminPassword
            myDe.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation


            Dim src As New DirectoryServices.DirectorySearcher(myDe)
            ' member is compared for equality with the computer's DN, so only groups that contain
            ' it directly are returned. Groups reached through nested membership are not included.
            ' The DN is escaped because distinguished names can contain characters that are
            ' special in filters.
            src.Filter = "(&(objectClass=group) (member=" & EscapeLdapFilterValue(DisName) & "))"
            src.SearchScope = DirectoryServices.SearchScope.Subtree

            Dim resc As DirectoryServices.SearchResultCollection
            resc = src.FindAll


            Dim listo As New List(Of String)

            Dim f As Int32 = 1
            Dim result As DirectoryServices.SearchResult

            For Each result In resc

                ' Each group is bound by its path only long enough to read sAMAccountName, and
                ' Using releases the entry after every iteration.
                Using de As New DirectoryServices.DirectoryEntry(result.Path)
                    listo.Add(de.Properties("sAMAccountName").Value.ToString)
                End Using


            Next
            resc.Dispose()

            ' Assigning to the function name sets the return value. If a listed exception is
            ' caught before this line, the function returns Nothing.
            GetComputerGroups = listo
        Catch ex As FormatException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error de formato del acceso a los grupos de los que el equipo es miembro  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the last value of attribute CProperty on the computer named CName, as a string. It
    ''' returns an empty string when no computer matches or the attribute has no value, and Nothing
    ''' after a caught exception.
    ''' </summary>
    Public Shared Function GetComputerPropertyOIdentifier(ByVal CName As String, ByVal CProperty As String) As String

        Dim myDe As New DirectoryServices.DirectoryEntry
        myDe.Username = Settings.adminLogon
        myDe.Password = Settings.adminPassword
        myDe.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Dim src As New DirectoryServices.DirectorySearcher(myDe)
        src.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(CName) & "))"
        src.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim resc As DirectoryServices.SearchResultCollection
        resc = src.FindAll

        ' An unknown computer is reported as an empty string, the same result as an empty
        ' attribute, with no message.
        If resc.Count = 0 Then
            Return ""
        End If

        Try


            Dim de As New DirectoryServices.DirectoryEntry(resc.Item(0).Path)
            ' Value is Nothing when the attribute has no values on the entry, so that case returns
            ' "" before any indexing.
            If de.Properties(CProperty).Value IsNot Nothing Then
                ' The collection is indexed directly, so one value or several both work. The last
                ' element is returned.
                Dim PropertyCollection As DirectoryServices.PropertyValueCollection = de.Properties(CProperty)

                GetComputerPropertyOIdentifier = PropertyCollection(PropertyCollection.Count - 1).ToString

            Else
                Return ""
            End If
        Catch ex As FormatException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error de formato del acceso al atributo del equipo  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo" & "No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo" & "La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Reads a large-integer attribute, which is exposed as an ActiveDs IADsLargeInteger with
    ''' 32-bit HighPart and LowPart, and returns it as a decimal string. It returns "" when no
    ''' computer matches or the attribute is empty.
    ''' </summary>
    Public Shared Function GetComputerPropertyLargeInterval(ByVal CName As String, ByVal CProperty As String) As String

        Dim myDe As New DirectoryServices.DirectoryEntry
        myDe.Username = Settings.adminLogon
        myDe.Password = Settings.adminPassword
        myDe.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Dim src As New DirectoryServices.DirectorySearcher(myDe)
        src.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(CName) & "))"
        src.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim resc As DirectoryServices.SearchResultCollection
        resc = src.FindAll

        If resc.Count = 0 Then
            Return ""
        End If
        Dim de As New DirectoryServices.DirectoryEntry(resc.Item(0).Path)
        Dim largeInteger As ActiveDs.IADsLargeInteger
        Dim high As Integer
        Dim low As Integer
        Dim int64Value As Long
        Dim bytes(7) As Byte

        Try
            If de.Properties(CProperty).Value IsNot Nothing Then

                largeInteger = de.Properties(CProperty).Value
                low = largeInteger.LowPart
                high = largeInteger.HighPart
                ' The parts are joined as bytes instead of with arithmetic, so a negative LowPart
                ' is read as its unsigned bit pattern. On a little-endian machine, HighPart 1 and
                ' LowPart -1 give the bytes FF FF FF FF 01 00 00 00, which ToInt64 reads as
                ' 8589934591 (4294967296 + 4294967295).
                BitConverter.GetBytes(low).CopyTo(bytes, 0)
                BitConverter.GetBytes(high).CopyTo(bytes, 4)
                int64Value = BitConverter.ToInt64(bytes, 0)

                ' The Long is converted to its decimal text because the function's return type is
                ' String.
                Return int64Value

            Else
                Return ""
            End If
        Catch ex As FormatException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error de formato del acceso al atributo del equipo  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo" & "No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo" & "La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo" & "Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Resolves name with GetDN, then passes rightelem, that DN, "Control total" and "Allow" to
    ''' MailClass.AddAceToDaclComputerNT. Only the three exception types below are turned into
    ''' messages, and any other error reaches the caller.
    ''' </summary>
    Public Shared Sub RightsComputer(ByVal name As String, ByVal rightelem As String)
        Try
            Dim d As String = GetDN(name)
            MailClass.AddAceToDaclComputerNT(rightelem, d, "Control total", "Allow")

        Catch ex As AccessViolationException
            MsgBox("Error al conceder permisos de administración sobre un equipo, no tiene permisos para poder concederlos " & ex.Message)
        Catch ex As ArgumentNullException
            MsgBox("Error al conceder permisos de administración sobre un equipo, no se ha encontrado el equipo o el objeto al que conceder los permisos " & ex.Message)
        Catch ex As ConstraintException
            MsgBox("Error al conceder permisos de administración sobre un equipo, asignar los permisos viola un regla preexistente " & ex.Message)
        End Try
    End Sub

End Class
