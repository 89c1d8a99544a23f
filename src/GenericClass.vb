' Looks up computer accounts in Active Directory through System.DirectoryServices, binding with
' the admin credentials held in Settings. Each public method builds its own domain root entry and
' DirectorySearcher and runs a subtree search limited to objectClass=computer. It then reads
' attributes from the first hit, or from every hit when building the full list. GetComputerList
' yields sAMAccountName values that can be passed to GetComputerProperty or
' GetComputerPropertyRefresh, while GetComputerlogonN and GetComputerlogonNCN map a distinguished
' name or a cn back to that sAMAccountName. Every caller-supplied search value goes through
' EscapeLdapFilterValue before it is placed in a filter, and no state is kept between calls.
Imports System.DirectoryServices

Partial Public Class GenericClass

    ''' <summary>
    ''' Obtener lista de todos los equipos del dominio 
    ''' </summary>
    ''' <returns>Lista de Equipos</returns>
    ''' <remarks>Se usa para obtener la lista de todos los pcs del dominio y luego buscar sus atributos por desfase de sAMaccount</remarks>
    Public Shared Function GetComputerList() As IList(Of String)
        ' With no path, the entry binds to the root of the domain the process belongs to, so the
        ' search below covers the whole domain. Secure requests Windows authentication with the
        ' given credentials, and Delegation lets the server act on the caller's behalf.
        Dim domainEntry As DirectoryEntry = New DirectoryEntry()
        domainEntry.Username = Settings.adminLogon
        domainEntry.Password = Settings.adminPassword
        domainEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The searcher uses domainEntry as its root, so entries later obtained from its results
        ' are bound with the same credentials.
        Dim computerSearcher As DirectorySearcher = New DirectorySearcher(domainEntry)
        ' An AND with a single term, so it matches exactly the objects whose objectClass includes
        ' computer. Together with Subtree scope, it finds them at any depth under the root.
        computerSearcher.Filter = "(&(objectClass=computer))"
        computerSearcher.SearchScope = SearchScope.Subtree
        Dim limpiarsAMaccount As String
        ' FindAll runs the query at this point and returns a collection that holds resources, so
        ' the collection is disposed at the end of the method.
        Dim results As SearchResultCollection = computerSearcher.FindAll()
        Dim memberNames As List(Of String) = New List(Of String)()
        ' Created up front so the Finally below always has an entry to dispose, even if
        ' GetDirectoryEntry throws on the first result.
        Dim computerEntry As DirectoryEntry = New DirectoryEntry()
        Dim computerLogOnResult As SearchResult
        If results.Count <> 0 Then
            For Each computerLogOnResult In results
                Try
                    computerEntry = computerLogOnResult.GetDirectoryEntry()
                    limpiarsAMaccount = computerEntry.Properties("sAMAccountName").Value.ToString
                    ' Names are added in the order the server returns the results, without sorting
                    ' or removing duplicates.
                    memberNames.Add(limpiarsAMaccount)
                Catch ex As FormatException
                    ' Each handler only shows a message box, and then the loop moves on to the
                    ' next result, so a failed read just leaves that name out. Exception types not
                    ' listed here are not caught and end the method.
                    MsgBox("Error de formato de los nombres de los equipos  " & ex.Message)
                Catch ex As AccessViolationException
                    MsgBox("Error al obtener los nombres de los equipos, No tienes permisos para acceder a los equipos " & ex.Message)
                Catch ex As ArgumentOutOfRangeException
                    MsgBox("Error al obtener los nombres de los equipos, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
                Catch ex As OperationCanceledException
                    MsgBox("Error al obtener los nombres de los equipos, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
                Catch ex As Data.OperationAbortedException
                    MsgBox("Error al obtener los nombres de los equipos, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
                Catch ex As OutOfMemoryException
                    MsgBox("Error al obtener los nombres de los equipos, La memoria está totalmente ocupada " & ex.Message)
                Catch ex As FieldAccessException
                    MsgBox("Error al obtener los nombres de los equipos, Error al acceder a al ubicación física del dato " & ex.Message)
                Catch ex As MissingFieldException
                    MsgBox("Error al obtener los nombres de los equipos, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
                Finally
                    ' Runs for every result whether or not the read succeeded, releasing that
                    ' result's entry before the next one is fetched.
                    computerEntry.Dispose()
                End Try
            Next

        End If

        ' Disposed in reverse order of creation: first the result collection, then the searcher,
        ' then the root entry.
        results.Dispose()
        computerSearcher.Dispose()
        domainEntry.Dispose()
        ' When no computer matches, an empty list is returned, not Nothing.
        Return memberNames

    End Function

    ''' <summary>
    ''' Pasar un dn logon de un equipo, y me devuelve un Nuevo Usuario (Texto)
    ''' </summary>
    ''' <param name="ComputerDN">Es un dn formado por uid (NumEmpleado) - dc (Delegacion) - dc (Subdelegacion)</param>
    ''' <returns>Nuevo Usuario (Texto)</returns>
    ''' <remarks>Para cargar los datos en el For each</remarks>
    Public Shared Function GetComputerlogonN(ByVal ComputerDN As String) As String


        Dim domainEntry As DirectoryEntry = New DirectoryEntry()
        domainEntry.Username = Settings.adminLogon
        domainEntry.Password = Settings.adminPassword
        domainEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim computerSearcher As DirectorySearcher = New DirectorySearcher(domainEntry)
        ' The DN is escaped like any other filter value, so a value such as
        ' CN=PC01,OU=Sales,DC=corp,DC=local is compared literally. Characters like * or ( inside
        ' it cannot change the structure of the filter.
        computerSearcher.Filter = "(&(objectClass=computer) (distinguishedName=" & EscapeLdapFilterValue(ComputerDN) & "))"
        computerSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = computerSearcher.FindAll()
        Dim onecycleResult As SearchResult

        ' This is the default result. It is also what comes back after a handled exception,
        ' because the Catch blocks leave Login unchanged.
        Dim Login As String = "No hay Datos"

        ' No match returns the same "No hay Datos" text as a match that lacks sAMAccountName, so
        ' callers cannot tell the two cases apart.
        If results.Count = 0 Then
            results.Dispose()
            Return "No hay Datos"

        Else

            ' A distinguishedName identifies a single object, so only the first result is read.
            onecycleResult = results.Item(0)

            Try

                ' GetDirectoryEntry is called once for this test and again for the read, and each
                ' call returns a new entry for the same object.
                If onecycleResult.GetDirectoryEntry().Properties("sAMAccountName").Value IsNot Nothing Then

                    Login = onecycleResult.GetDirectoryEntry().Properties("sAMAccountName").Value.ToString()
                Else

                    Login = "No hay Datos"
                End If

            Catch ex As FormatException
                MsgBox("Error de formato de los nombre login del equipo  " & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error al obtener el nombre de login del equipo, No tienes permisos para acceder al equipo " & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error al obtener el nombre de login del equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error al obtener el nombre de login del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Error al obtener el nombre de login del equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error al obtener el nombre de login del equipo, La memoria está totalmente ocupada " & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al obtener el nombre de login del equipo, Error al acceder a al ubicación física del dato " & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al obtener el nombre de login del equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
            End Try

        End If

        results.Dispose()
        Return Login

    End Function

    ''' <summary>
    ''' Obtener atributo del pc segun nombre login, si el valor del atributo es nulo se da valor vacio
    ''' </summary>
    ''' <param name="ComputerName">Nombre Login del pc</param>
    ''' <param name="ComputerProperty">Parámetro a devolver</param>
    ''' <returns>Valor del atributo del pc solicitado</returns>
    ''' <remarks>Se utiliza para obtener un atributo del pc pasando por referencia un desfase de sAMAccount</remarks>
    Public Shared Function GetComputerProperty(ByVal ComputerName As String, ByVal ComputerProperty As String) As String

        Dim domainEntry As DirectoryEntry = New DirectoryEntry()
        domainEntry.Username = Settings.adminLogon
        domainEntry.Password = Settings.adminPassword
        domainEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim computerSearcher As DirectorySearcher = New DirectorySearcher(domainEntry)
        ' Example: ComputerName PC01$ gives the filter (&(objectClass=computer)
        ' (sAMAccountName=PC01$)). Because sAMAccountName is unique within a domain, results(0) is
        ' the only candidate.
        computerSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(ComputerName) & "))"
        computerSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = computerSearcher.FindAll()
        Dim computerResult As SearchResult
        ' Stays "" when no computer matches, when the attribute has no value, or when a handled
        ' exception is caught, so an empty return can mean any of these.
        Dim attributeValue As String = ""

        If (results.Count = 0) Then
            results.Dispose()
            Return ""
        End If

        Try

            computerResult = results(0)
            ' ComputerProperty is used as given. An attribute the entry does not have yields Nothing
            ' here, which is turned into "".
            If computerResult.GetDirectoryEntry().Properties(ComputerProperty).Value Is Nothing Then

                attributeValue = ""

            Else
                ' For a multi-valued attribute, Value is an Object array, and ToString then
                ' returns the array's type name rather than the values.
                attributeValue = computerResult.GetDirectoryEntry().Properties(ComputerProperty).Value.ToString()

            End If

        Catch ex As FormatException
            MsgBox("Error de formato del dato que se quiere obtener  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

        results.Dispose()
        Return attributeValue

    End Function

    ''' <summary>
    ''' Follows the same search, escaping and return rules as GetComputerProperty. The difference is
    ''' that the attribute is read through a newly built entry whose cache is loaded for that one
    ''' attribute only.
    ''' </summary>
    Public Shared Function GetComputerPropertyRefresh(ByVal ComputerName As String, ByVal ComputerProperty As String) As String


        Dim domainEntry As DirectoryEntry = New DirectoryEntry()
        domainEntry.Username = Settings.adminLogon
        domainEntry.Password = Settings.adminPassword
        domainEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim computerSearcher As DirectorySearcher = New DirectorySearcher(domainEntry)
        computerSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscapeLdapFilterValue(ComputerName) & "))"
        computerSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = computerSearcher.FindAll()

        Dim attributeValue As String = ""

        ' No match returns "" before any entry is built, so Computer below is created only when a
        ' result exists.
        If (results.Count = 0) Then
            results.Dispose()
            Return ""
        End If

        ' The entry is rebuilt from the result's Path, with the same credentials as the search
        ' root.
        Dim Computer As New DirectoryEntry(results(0).Path, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Try

            ' New String(0) is a one-element array, so only ComputerProperty is loaded into the
            ' property cache. This also covers attributes the directory does not send unless they
            ' are named.
            Computer.RefreshCache(New String(0) {ComputerProperty})

            ' RefreshCache only fills the cache. An attribute the object lacks still reads as
            ' Nothing here and is returned as "", and a multi-valued one gives the array's type
            ' name, as in GetComputerProperty.
            If Computer.Properties(ComputerProperty).Value Is Nothing Then

                attributeValue = ""

            Else
                attributeValue = Computer.Properties(ComputerProperty).Value.ToString()

            End If

        Catch ex As FormatException
            MsgBox("Error de formato del dato que se quiere obtener  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try

        ' Computer is released before the result collection whose Path it was built from.
        Computer.Dispose()
        results.Dispose()
        Return attributeValue

    End Function


    ''' <summary>
    ''' Pasar un cn canónico de un equipo, y me devuelve el nombre login del equipo
    ''' </summary>
    ''' <param name="ComputerCN">Es un dn formado por cn(nombre canónico del equipo)</param>
    ''' <returns>El Login de Equipo</returns>
    ''' <remarks>Para cargar un computer Combo box</remarks>
    Public Shared Function GetComputerlogonNCN(ByVal ComputerCN As String) As String


        Dim domainEntry As DirectoryEntry = New DirectoryEntry()
        domainEntry.Username = Settings.adminLogon
        domainEntry.Password = Settings.adminPassword
        domainEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim computerSearcher As DirectorySearcher = New DirectorySearcher(domainEntry)
        ' A cn is only unique within one container, so computers with the same cn in different OUs
        ' all match, and only the first one returned is used.
        computerSearcher.Filter = "(&(objectClass=computer) (cn=" & EscapeLdapFilterValue(ComputerCN) & "))"
        computerSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = computerSearcher.FindAll()
        Dim onecycleResult As SearchResult

        ' Unlike GetComputerlogonN, this method signals missing data with "" instead of "No hay
        ' Datos", so callers must compare against the right value.
        Dim Nlogin As String = ""

        If results.Count = 0 Then

            results.Dispose()
            Return ""
        End If

        ' Results arrive in server order, so when several objects share the cn, which one comes
        ' first is not fixed by this code.
        onecycleResult = results.Item(0)

        Try

            If onecycleResult.GetDirectoryEntry().Properties("sAMAccountName").Value IsNot Nothing Then

                Nlogin = onecycleResult.GetDirectoryEntry().Properties("sAMAccountName").Value.ToString()
            Else

                Nlogin = ""
            End If

        Catch ex As FormatException
            MsgBox("Error de formato del nombre canónico del equipo  " & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
        Catch ex As Data.OperationAbortedException
            MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener el valor del atributo del equipo, Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try


        results.Dispose()
        Return Nlogin

    End Function

    ''' <summary>
    ''' Escapes the characters that have meaning in an LDAP search filter, writing each one as a
    ''' backslash followed by two hex digits, so the caller's value is compared as literal text.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing is passed back unchanged. VB's & operator then treats it as an empty string when
        ' the filter is built.
        If value Is Nothing Then Return value
        ' The backslash must be replaced first, or the backslashes added for the other characters
        ' would be escaped again, turning * into \5c2a instead of \2a. Example: a*(b) becomes
        ' a\2a\28b\29, and Chr(0) becomes \00.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
    End Function

End Class
