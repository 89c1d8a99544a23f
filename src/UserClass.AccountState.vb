' Shared helpers that look up one Active Directory user by sAMAccountName and then read or change
' its account state: disable, enable, unlock, delete, and set, clear or read the account expiry.
' Every method escapes the name with EscapeLdapFilter, builds the same objectClass=user filter,
' searches from a DirectoryEntry root and works on the first hit only, opening a new entry on that
' hit's path. Most writes bind with Settings.adminLogon and Settings.adminPassword and persist
' through CommitChanges, and expected failures are shown through MsgBox or Console output instead
' of being thrown. The methods share no state and can be called in any order.
Imports System
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Collections.Generic
Imports Microsoft.Win32.Registry

Partial Public Class UserClass

    ''' <summary>
    ''' Escapes LDAP filter metacharacters so a user name is matched literally and cannot change the
    ''' filter's structure. Backslash is replaced first; replacing it later would re-escape the
    ''' backslashes that the other replacements insert. Example: a*b(c) becomes a\2ab\28c\29.
    ''' Nothing is passed through unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Finds the user under the root returned by GetDirectoryEntry, searching the whole subtree,
    ''' and sets the disable flag in userAccountControl while keeping every other bit. Only
    ''' permission, null-argument and constraint exceptions from the commit are caught and shown;
    ''' any other exception reaches the caller.
    ''' </summary>
    Public Shared Sub DisableAccount(ByVal sUserName As String)
        Dim path As DirectoryEntry
        path = GetDirectoryEntry()
        Dim search As DirectorySearcher = New DirectorySearcher(path)
        search.Filter = "(&(objectClass=user)(SAMAccountName=" + EscapeLdapFilter(sUserName) + "))"
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResult = search.FindOne()

        If Not (results Is Nothing) Then
            ' The entry is reopened from the result path so that the write carries the admin
            ' credentials set on the next lines.
            Dim userEntry As DirectoryEntry = New DirectoryEntry(results.Path)
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' userAccountControl is a bit mask, so OR-ing keeps the existing flags: 512 becomes
            ' 514, and an account that is already disabled keeps the same value.
            Dim exp As Integer = userEntry.Properties("userAccountControl").Value
            userEntry.Properties("userAccountControl").Value = exp Or 2  ' ADS_UF_ACCOUNTDISABLE
            Try
                userEntry.CommitChanges()

            Catch ex As UnauthorizedAccessException
                MsgBox("Error al deshabilitar la cuenta de usuario, no tiene permisos para deshabilitar una cuenta de usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al deshabilitar la cuenta de usuario, no se ha encontrado el usuario que se quiere deshabilitar " + ex.Message)
            Catch ex As Data.ConstraintException
                MsgBox("Error al deshabilitar la cuenta de usuario, se producen incompatibilidades con las reglas preexistentes " + ex.Message)
            End Try
            ' Placed after the Try so the entry is also closed when a caught commit error has been
            ' shown.
            userEntry.Close()
        Else
            MsgBox("Usuario no existe")
        End If

        path.Close()
    End Sub

    ''' <summary>
    ''' Deletes the first user that matches the name. A DirectoryEntry with no path binds to the
    ''' default naming context of the current domain, and DirectorySearcher searches the subtree by
    ''' default, so the whole domain is searched. Removal goes through the parent container's
    ''' Children.Remove, which deletes the object at once without a CommitChanges call.
    ''' </summary>
    Public Shared Sub RemoveUser(ByVal UserName As String)
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword
        path.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        'Creating a search object
        Dim search As New DirectorySearcher()

        'Root of the search object
        search.SearchRoot = path

        'Search filter by user sam account name

        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        'Collection of directory entries resulted from search
        Dim resultedUser As SearchResultCollection = search.FindAll()

        'if no user exists report it
        If resultedUser.Count = 0 Then
            ' A missing user is only written to the console; no message box appears and nothing is
            ' thrown.
            Console.WriteLine("usuario no existe")

        Else
            'Path of the resulted user
            Dim user As New DirectoryEntry(resultedUser(0).Path, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

            'Calling Remove() method to remove the resulted user
            user.Parent.Children.Remove(user)

        End If
    End Sub

    ''' <summary>
    ''' Clears the lockout of the first matching user through the ADSI IsAccountLocked property. The
    ''' search root carries the admin account, but the user entry opened from the result path is
    ''' given no credentials, so the write runs under the caller's own identity.
    ''' </summary>
    Public Shared Sub UnlockUser(ByVal UserName As String)
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword

        ''creating a searcher
        Dim search As New DirectorySearcher()

        ''root of the searcher
        search.SearchRoot = path

        ''filter by user sam account name
        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        ''your result
        Dim resultedUser As SearchResultCollection


        ''get collection of searched objects
        resultedUser = search.FindAll()

        ''if resulted objects doesnot contain any entries
        If resultedUser.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            Dim user As New DirectoryEntry(resultedUser(0).Path)

            ' InvokeSet only stages the change in the entry's property cache; nothing reaches the
            ' directory until CommitChanges runs below.
            user.InvokeSet("IsAccountLocked", False)
            Try
                user.CommitChanges()

            Catch ex As UnauthorizedAccessException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " + ex.Message)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Sets the expiry of the first matching user to midnight of the day after the given date's UTC
    ''' day. Dat must convert implicitly to Date; a value that cannot be converted raises an
    ''' InvalidCastException that is not caught here.
    ''' </summary>
    Public Shared Sub SetExpirationTime(ByVal UserName As String, ByVal Dat As Object)
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword

        ''creating a searcher
        Dim search As New DirectorySearcher()

        ''root of the searcher
        search.SearchRoot = path

        ''filter by user sam account name
        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        ''your result
        Dim resultedUser As SearchResultCollection


        ''get collection of searched objects
        resultedUser = search.FindAll()

        ''if resulted objects doesnot contain any entries
        If resultedUser.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else

            Dim user As New DirectoryEntry(resultedUser(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim Fecha As Date
            Fecha = Dat

            Dim ZonaHoraria As TimeZone = TimeZone.CurrentTimeZone
            ' The date is treated as local time and converted to UTC before it is truncated, so
            ' the UTC calendar day decides the stored value.
            Dim hora As DateTime = ZonaHoraria.ToUniversalTime(Fecha)
            Dim Timedate As Date

            Timedate = New Date(hora.Year, hora.Month, hora.Day)

            ' Worked example: a value whose UTC form is 22:00 on day 15 truncates to 00:00 on day
            ' 15 and then becomes 00:00 on day 16, which is the value handed to ADSI.
            Timedate = Timedate.AddDays(1)


            ' NativeObject is late bound, so AccountExpirationDate is resolved at run time on the
            ' ADSI user object, and a missing member fails only when this line runs.
            user.NativeObject.AccountExpirationDate = Timedate

            Try
                user.CommitChanges()

            Catch ex As UnauthorizedAccessException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " + ex.Message)
            End Try


        End If


    End Sub

    ''' <summary>
    ''' Clears the expiry of the first matching user. Active Directory reads an accountExpires value
    ''' of 0 as meaning the account never expires.
    ''' </summary>
    Public Shared Sub RemoveExpirationTime(ByVal UserName As String)
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword

        ''creating a searcher
        Dim search As New DirectorySearcher()

        ''root of the searcher
        search.SearchRoot = path

        ''filter by user sam account name
        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        ''your result
        Dim resultedUser As SearchResultCollection


        ''get collection of searched objects
        resultedUser = search.FindAll()

        ''if resulted objects doesnot contain any entries
        If resultedUser.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else

            Dim user As New DirectoryEntry(resultedUser(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            user.Properties("AccountExpires").Value = 0
            Try
                user.CommitChanges()

            Catch ex As UnauthorizedAccessException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " + ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns the expiry of the first matching user, moved two hours earlier. In a Date function,
    ''' Return Nothing yields Date.MinValue. The caller also gets Date.MinValue when one of the
    ''' caught read exceptions occurs, because control then runs to the end of the function.
    ''' </summary>
    Public Shared Function GetExpirationTime(ByVal UserName As String) As Date
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword

        ''creating a searcher
        Dim search As New DirectorySearcher()

        ''root of the searcher
        search.SearchRoot = path

        ''filter by user sam account name
        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        ''your result
        Dim resultedUser As SearchResultCollection


        ''get collection of searched objects
        resultedUser = search.FindAll()

        ''if resulted objects doesnot contain any entries
        If resultedUser.Count = 0 Then
            Return Nothing
        Else

            Dim user As New DirectoryEntry(resultedUser(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Try
                Dim fe As DateTime = user.NativeObject.AccountExpirationDate
                fe = fe.AddHours(-2)
                Return (fe)
            Catch ex As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice la fecha en la que expira la cuenta de usuario " + ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " + ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try

            Try
                user.CommitChanges()
            Catch ex As UnauthorizedAccessException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " + ex.Message)
            End Try

        End If


    End Function

    ''' <summary>
    ''' Reports whether the first matching user is locked out by reading the ADSI IsAccountLocked
    ''' property. An unknown user shows a message and returns False. A caught read exception also
    ''' ends the function with False, the Boolean default, so False alone does not show that the
    ''' account is unlocked.
    ''' </summary>
    Public Shared Function isUserlocked(ByVal UserName As String) As Boolean
        Dim path As New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword
        path.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        'Creating a search object
        Dim search As New DirectorySearcher()

        'Root of the search object
        search.SearchRoot = path

        'Search filter by user sam account name

        search.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UserName) + "))"

        'Collection of directory entries resulted from search
        Dim resultedUser As SearchResultCollection = search.FindAll()

        'if no user exists report it
        If resultedUser.Count = 0 Then
            MsgBox("usuario no existe")
            Return (False)

        Else
            'Path of the resulted user
            Dim user As New DirectoryEntry(resultedUser(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Try
                ' Convert.ToBoolean turns the boxed value from InvokeGet into a Boolean; a Nothing
                ' result converts to False.
                Return (Convert.ToBoolean(user.InvokeGet("IsAccountLocked")))
            Catch ex As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice si el usuario está deshabilitado " + ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " + ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try


        End If

    End Function

    ''' <summary>
    ''' Private helper that enables the first matching user by clearing the disable flag in
    ''' userAccountControl. Like DisableAccount, it searches the whole subtree and acts only on the
    ''' first hit, binding both the root and the user entry with the admin account.
    ''' </summary>
    Private Shared Sub EnableAccount2(ByVal sUserName As String)
        Dim path As DirectoryEntry
        path = New DirectoryEntry()
        path.Username = Settings.adminLogon
        path.Password = Settings.adminPassword
        Dim search As DirectorySearcher = New DirectorySearcher(path)
        search.Filter = "(&(objectClass=user)(SAMAccountName=" + EscapeLdapFilter(sUserName) + "))"
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResult = search.FindOne()

        If Not (results Is Nothing) Then
            Dim userEntry As DirectoryEntry = New DirectoryEntry(results.Path)
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            Dim exp As Integer = userEntry.Properties("userAccountControl").Value
            userEntry.Properties("userAccountControl").Value = exp Or 1
            userEntry.CommitChanges()
            ' The value is rebuilt from the original exp, so the final stored mask is the mask
            ' that was read with the disable bit cleared: 514 becomes 512, and 512 stays 512.
            userEntry.Properties("userAccountControl").Value = exp And Not 2   ' clear ADS_UF_ACCOUNTDISABLE
            userEntry.CommitChanges()
            userEntry.Close()
        Else
            Console.WriteLine("El usuario no existe")
        End If
        path.Close()

    End Sub


    ''' <summary>
    ''' Reports the AccountDisabled flag of the first matching user through the IADsUser interface
    ''' from the ActiveDs interop. Neither the search root nor the user entry carries explicit
    ''' credentials. When the user is missing or a caught exception occurs, control reaches the end
    ''' and the function returns False, the Boolean default.
    ''' </summary>
    Public Shared Function isDisabled(ByVal Name As String) As Boolean
        Dim path As DirectoryEntry
        path = New DirectoryEntry()
        Dim search As DirectorySearcher = New DirectorySearcher(path)
        search.Filter = "(&(objectClass=user)(SAMAccountName=" + EscapeLdapFilter(Name) + "))"
        search.SearchScope = SearchScope.Subtree
        Dim results As SearchResult = search.FindOne()

        If Not (results Is Nothing) Then
            Dim userEntry As DirectoryEntry = New DirectoryEntry(results.Path)
            Dim adsUser As ActiveDs.IADsUser
            ' Assigning NativeObject to the typed IADsUser variable converts the late-bound COM
            ' object. An object without that interface would fail here, outside the Try, so its
            ' exception would not be caught by the handlers below.
            adsUser = userEntry.NativeObject

            Try
                If adsUser.AccountDisabled Then
                    Return (True)
                Else
                    Return (False)
                End If
            Catch ex As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice si el usuario está deshabilitado " + ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " + ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try

            userEntry.Close()

        Else
            MsgBox("Usuario no existe")
        End If
        path.Close()

    End Function


End Class
