Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Partial Public Class MailClass

    Private Shared Function EscapeLdapFilter(ByVal value As String) As String
        ' Nothing is passed through unchanged.
        If value Is Nothing Then Return value
        ' Backslash must be escaped first; otherwise the backslashes added for the other
        ' characters would be escaped again. Example: "a*b" becomes "a\2ab".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    Public Shared Function EmailAddressCheck(ByVal emailAddress As String) As Boolean
        Dim emailAddressPattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        ' Regex.Match throws ArgumentNullException when emailAddress is Nothing.
        Dim emailAddressMatch As Match = Regex.Match(emailAddress, emailAddressPattern)
        ' The result depends only on whether the anchored pattern matched; no other check is made.
        If emailAddressMatch.Success Then
            EmailAddressCheck = True
        Else
            EmailAddressCheck = False
        End If
    End Function
    ''' <summary>
    ''' Mail-enables a domain account in several steps. It finds the account by sAMAccountName, then
    ''' finds the mailbox store whose cn is MailboxStoreName on the Exchange server whose cn is
    ''' Server. If the account has no msExchMailboxGuid yet, it creates the mailbox through
    ''' CreateMailbox and then commits the user entry. Results are reported only through message
    ''' boxes; nothing is returned.
    ''' </summary>
    Public Shared Sub User_MailEnable(ByVal UName As String, ByVal MailboxStoreName As String, ByVal Server As String)
        Try


            ' Get Domain Admin Logon


            Dim src As DirectoryEntry
            Dim ssrc As DirectorySearcher


            ' A DirectoryEntry with no path binds to the default domain, so users are searched
            ' across the whole domain.
            src = New DirectoryEntry()
            ' Every DirectoryEntry in this class is given the admin logon from Settings, so all
            ' binds and writes run as that account.
            src.Username = Settings.adminLogon
            src.Password = Settings.adminPassword
            ' Secure requests authenticated (Kerberos or NTLM) binding; Delegation lets the bound
            ' credentials be passed on to further servers.
            src.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ssrc = New DirectorySearcher()
            ssrc.SearchRoot = src
            ' The escaped name keeps characters such as * or ( in UName from changing the filter.
            ' A name of "*" is searched literally rather than matching every user.
            ssrc.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(UName) + "))"
            Dim results2 As SearchResultCollection = ssrc.FindAll()

            Dim user As String

            ' When more than one entry matches, the first one returned is used.
            If results2.Count <> 0 Then
                user = results2(0).Path
            Else
                MsgBox("El usuario no existe")
                Return
            End If

            Dim mailboxstore As String
            ' RootDSE is read only to learn the configuration naming context, where the Exchange
            ' server and store objects are kept.
            Dim DServ As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")
            DServ.Username = Settings.adminLogon
            DServ.Password = Settings.adminPassword
            DServ.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim confNC As String = "LDAP://" + DServ.Properties("configurationNamingContext").Value

            ' No Username or Password is set on this entry, so the configuration search binds with
            ' the running process's own credentials.
            Dim Dentry As DirectoryEntry = New DirectoryEntry(confNC)
            Dim Dsearch As DirectorySearcher = New DirectorySearcher(Dentry)
            Dim results As SearchResultCollection
            Dim i As Integer

            ' Every Exchange server object under the configuration container is listed, and the
            ' one whose cn equals Server is used.
            Dsearch.Filter = "(&(objectCategory=msExchExchangeServer))"
            Dsearch.SearchScope = DirectoryServices.SearchScope.Subtree
            results = Dsearch.FindAll()
            ' When no Exchange server is found, the message is shown but execution continues.
            ' mailboxstore stays Nothing, and the mailbox is refused further down only if the
            ' account still needs one.
            If results.Count <> 0 Then
                For i = 0 To results.Count - 1
                    If Server = results(i).GetDirectoryEntry.Properties("cn").Value.ToString Then
                        Dim serverDN As String = results(i).GetDirectoryEntry.Properties("distinguishedName").Value.ToString

                        Dim mailboxStores As SearchResultCollection
                        ' A Nothing result from GetMailBoxStores makes this server be skipped, and
                        ' the scan moves to the next one.
                        mailboxStores = GenericClass.GetMailBoxStores(serverDN)
                        If mailboxStores Is Nothing Then Continue For

                        For Each MailBoxSt As Object In mailboxStores
                            ' If several stores on matching servers share this cn, the last one
                            ' found wins.
                            If MailBoxSt.GetDirectoryEntry.Properties("cn").Value.ToString = MailboxStoreName Then
                                mailboxstore = MailBoxSt.GetDirectoryEntry.path
                            End If
                        Next

                    End If
                Next
            Else
                MsgBox("Error con el Mailbox")
            End If

            ' The user's entry is bound again from the search result's path, this time with the
            ' admin credentials, so it can be read and written.
            Dim ent As New DirectoryEntry(user)
            ent.Username = Settings.adminLogon
            ent.Password = Settings.adminPassword
            ent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The account name is kept here as the fallback display name applied below.
            Dim sAMAccountName As String = ent.Properties("sAMAccountname").Value
            ' msExchMailboxGuid is only present once the account has a mailbox, so an existing
            ' mailbox is never created twice.
            If ent.Properties("msExchMailboxGuid").Value Is Nothing Then
                ' The store is required only in this branch, so an account that already has a
                ' mailbox is not blocked by a wrong store or server name.
                If String.IsNullOrEmpty(mailboxstore) Then
                    MsgBox("Error con el Mailbox")
                    Return
                End If
                If ent.Properties("displayName").Value Is Nothing Then
                    ' displayName is added on ent, which is only written by the CommitChanges
                    ' after this block, after CreateMailbox has committed its own entry.
                    ent.Properties("displayName").Add(sAMAccountName)
                End If
                ' Create mailbox for user



                Dim mbstorent As New DirectoryEntry(mailboxstore)
                mbstorent.Username = Settings.adminLogon
                mbstorent.Password = Settings.adminPassword
                mbstorent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' The store's distinguished name is the value handed to CreateMailbox as homeMDB.
                Dim HomeMDB As String = mbstorent.Properties("distinguishedName").Value
                Try
                    ' CreateMailbox is given the user's distinguished name, searches for it again,
                    ' and commits its own entry. Its Boolean result is not examined here.
                    CreateMailbox(ent.Properties("distinguishedName").Value, HomeMDB)
                Catch ax As System.AccessViolationException
                    MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo " & ax.Message)
                Catch ax As System.ArgumentNullException
                    MsgBox("Error al crear el buzón del usuario, la dirección del usuario no puede ser nula " & ax.Message)
                Catch fx As System.FormatException
                    MsgBox("Error al crear el buzón del usuario, la dirección del usuario no es válida " & fx.Message)
                End Try
            Else
                ' Even on this path the CommitChanges below still runs on ent, which carries no
                ' pending change in this case.
                MsgBox("El usuario ya tiene mail asignado")
            End If
            Try
                ' Writes the displayName added above, if any. This runs whether or not the mailbox
                ' creation succeeded.
                ent.CommitChanges()
            Catch ax As System.UnauthorizedAccessException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, No tiene permisos para poder hacerlo " & ax.Message)
            Catch ax As System.ArgumentNullException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, No se pueden introducir argumentos nulos " & ax.Message)
            Catch fx As System.FormatException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, El formato de los datos no es el adecuado " & fx.Message)
            End Try
        Catch e As Exception
            ' Any exception other than the three handled around the commits ends here and is
            ' shown in a message box.
            MsgBox(e.Message & vbNewLine & e.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets mailNickName on the account found by sAMAccountName. The change is made only when the
    ''' account already has a homeMDB. A missing account or mailbox is reported on the console,
    ''' while a failed commit is reported in a message box.
    ''' </summary>
    Public Shared Sub ModifyNickName(ByVal User As String, ByVal NicKName As String)
        'Obtenemos el directoryEntry del servicio LDAP
        Dim myRoot As DirectoryEntry = UserClass.GetDirectoryEntry()
        myRoot.Username = Settings.adminLogon
        myRoot.Password = Settings.adminPassword
        myRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim myDirectorySearcher As New DirectorySearcher(myRoot)
        'Creamos el filtro de busqueda
        myDirectorySearcher.Filter = "(&(objectClass=user)(sAMAccountName=" & EscapeLdapFilter(User) & "))"
        myDirectorySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
        'Ejecutamos la busqueda
        Dim myUserSearchResult As SearchResult = myDirectorySearcher.FindOne
        'Si hay resultados
        If myUserSearchResult IsNot Nothing Then
            ' The admin logon is set on this entry, so the commit runs with the admin
            ' credentials, not the current user's.
            Dim myUser As New DirectoryEntry(myUserSearchResult.Path)
            myUser.Username = Settings.adminLogon
            myUser.Password = Settings.adminPassword
            myUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            'Comprobamos que el usuario tenga mail
            If myUser.Properties("homemdb").Value IsNot Nothing Then

                ' Assigning Value replaces any existing mailNickName rather than adding a second
                ' value.
                myUser.Properties("mailNickName").Value = NicKName
                Try
                    myUser.CommitChanges()
                Catch ax As System.UnauthorizedAccessException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, No tiene permisos para poder hacerlo " & ax.Message)
                Catch ax As System.ArgumentNullException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, No se pueden introducir argumentos nulos " & ax.Message)
                Catch fx As System.FormatException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, El formato de los datos no es el adecuado " & fx.Message)
                End Try
            Else
                Console.WriteLine("El usuario introducido no dispone de cuenta de correo")
            End If
        Else
            Console.WriteLine("El usuario introducido no existe")

        End If
    End Sub

    ''' <summary>
    ''' Creates a mailbox in the homeMDB store for the account with distinguished name userDN. It
    ''' returns True once the creation has been attempted. It returns False when an uncaught
    ''' exception reaches the outer handler or when no account is found.
    ''' </summary>
    Public Shared Function CreateMailbox(ByVal userDN As String, ByVal homeMDB As String) As Boolean
        Try
            ' With no path, the entry binds to the default domain, so the search covers the whole
            ' domain.
            Dim de As DirectoryEntry = New DirectoryEntry()
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim ds As DirectorySearcher = New DirectorySearcher()
            ds.SearchRoot = de
            ' The account is looked up again by distinguishedName so the CDOEXM interface is taken
            ' from a freshly bound entry carrying the admin credentials.
            ds.Filter = "(&(objectClass=user) (distinguishedName=" + EscapeLdapFilter(userDN) + "))"
            ' Only the first result is used below; a distinguishedName identifies a single object.
            Dim results As SearchResultCollection = ds.FindAll()


            If results.Count <> 0 Then
                ' The entry is rebuilt from the search result's path with the admin credentials,
                ' so the native object below is bound as that account.
                Dim deUser As DirectoryEntry = New DirectoryEntry(results(0).Path)
                deUser.Username = Settings.adminLogon
                deUser.Password = Settings.adminPassword
                deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                If Not deUser Is Nothing Then
                    ' NativeObject is the underlying ADSI user; the cast to IMailboxStore only
                    ' works where the CDOEXM components are installed.
                    Dim isbox As CDOEXM.IMailboxStore = CType(deUser.NativeObject, CDOEXM.IMailboxStore)
                    ' CreateMailbox only sets attributes on the cached user object; nothing
                    ' reaches the directory until CommitChanges below.
                    isbox.CreateMailbox(homeMDB)
                    Try
                        deUser.CommitChanges()
                    Catch ax As System.UnauthorizedAccessException
                        MsgBox("Error al crear el buxón del usuario, No tiene permisos para poder hacerlo " & ax.Message)
                    Catch ax As System.ArgumentNullException
                        MsgBox("Error al crear el buxón del usuario, No se pueden introducir argumentos nulos " & ax.Message)
                    Catch fx As System.FormatException
                        MsgBox("Error al crear el buxón del usuario, El formato de los datos no es el adecuado " & fx.Message)
                    End Try
                    ' True is returned even when the commit failed with one of the three caught
                    ' exceptions; only other exceptions reach the outer handler and give False.
                    Return True


                Else
                    Return False

                End If
            Else

                ' After the message the function reaches End Function without a Return, so it
                ' yields the Boolean default, False.
                MsgBox("El usuario no existe")
            End If
        Catch e As Exception
            ' Failures such as a missing CDOEXM component or a failed cast land here, are shown,
            ' and give False.
            MsgBox(e.Message & vbNewLine & e.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes the mailbox of the account found by sAMAccountName. It uses the same search, bind
    ''' and commit sequence as CreateMailbox, and the return value follows the same rules.
    ''' </summary>
    Public Shared Function DeleteMailbox(ByVal user As String) As Boolean
        Try
            Dim de As DirectoryEntry = New DirectoryEntry()
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim ds As DirectorySearcher = New DirectorySearcher()
            ds.SearchRoot = de
            ' The account is matched by sAMAccountName here, not by distinguished name as in
            ' CreateMailbox.
            ds.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(user) + "))"
            Dim results As SearchResultCollection = ds.FindAll()


            If results.Count <> 0 Then
                Dim deUser As DirectoryEntry = New DirectoryEntry(results(0).Path)
                deUser.Username = Settings.adminLogon
                deUser.Password = Settings.adminPassword
                deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                If Not deUser Is Nothing Then
                    ' The cast works only on a bound user object whose native ADSI object exposes
                    ' the CDOEXM mailbox interface; otherwise the outer handler catches it.
                    Dim isbox As CDOEXM.IMailboxStore = CType(deUser.NativeObject, CDOEXM.IMailboxStore)
                    ' DeleteMailbox, like CreateMailbox, takes effect only after CommitChanges.
                    isbox.DeleteMailbox()
                    Try
                        deUser.CommitChanges()
                    Catch ax As System.UnauthorizedAccessException
                        MsgBox("Error al eliminar el buxón del usuario, No tiene permisos para poder hacerlo " & ax.Message)
                    Catch ax As System.ArgumentNullException
                        MsgBox("Error al eliminar el buxón del usuario, No se pueden introducir argumentos nulos " & ax.Message)
                    Catch fx As System.FormatException
                        MsgBox("Error al eliminar el buxón del usuario, El formato de los datos no es el adecuado " & fx.Message)
                    End Try
                    ' True is returned after a caught commit failure as well; callers cannot tell
                    ' it apart from success.
                    Return True

                Else
                    Return False

                End If
            Else
                ' Without a Return after this message, the function ends and returns False by
                ' default.
                MsgBox("El usuario no existe")
            End If
        Catch e As Exception
            MsgBox(e.Message & vbNewLine & e.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves the mailbox of the account found by sAMAccountName to the store named MailboxStoreName
    ''' on server Server. The store is located first, and the method stops with False before
    ''' touching the account if the store is not found. It then performs the move and the commit
    ''' together.
    ''' </summary>
    Public Shared Function MoveMailbox(ByVal user As String, ByVal MailboxStoreName As String, ByVal Server As String) As Boolean
        Try
            ' Get Domain Admin Logon
            Dim mailboxstore As String

            ' The same RootDSE lookup as in User_MailEnable gives the configuration container to
            ' search.
            Dim DServ As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")
            DServ.Username = Settings.adminLogon
            DServ.Password = Settings.adminPassword
            DServ.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim confNC As String = "LDAP://" + DServ.Properties("configurationNamingContext").Value

            Dim Dentry As DirectoryEntry = New DirectoryEntry(confNC)
            ' Unlike User_MailEnable, this configuration entry is also given the admin
            ' credentials, so the server search runs as the admin account.
            Dentry.Username = Settings.adminLogon
            Dentry.Password = Settings.adminPassword
            Dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim Dsearch As DirectorySearcher = New DirectorySearcher(Dentry)
            ' Declared as Object, so Count, GetDirectoryEntry and path below are resolved by late
            ' binding at run time.
            Dim results As Object

            Dsearch.Filter = "(&(objectCategory=msExchExchangeServer))"
            Dsearch.SearchScope = DirectoryServices.SearchScope.Subtree
            results = Dsearch.FindAll()
            ' When the search finds nothing, the loop is skipped and mailboxstore stays Nothing,
            ' which the check below turns into a False result.
            If Not results.Count = 0 Then

                For Each SVR As Object In results
                    ' SVR is an Object, so GetDirectoryEntry and Properties are resolved at run
                    ' time. A server entry without a cn value raises an exception here, which the
                    ' outer handler catches.
                    If Server = SVR.GetDirectoryEntry.Properties("cn").Value.ToString Then
                        Dim serverDN As String = SVR.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                        Dim mailboxStores As SearchResultCollection
                        mailboxStores = GenericClass.GetMailBoxStores(serverDN)
                        ' Servers for which GetMailBoxStores returns Nothing are skipped without a
                        ' message.
                        If mailboxStores Is Nothing Then Continue For

                        For Each MailBoxSt As Object In mailboxStores
                            If MailBoxSt.GetDirectoryEntry.Properties("cn").Value.ToString = MailboxStoreName Then
                                mailboxstore = MailBoxSt.GetDirectoryEntry.path
                            End If
                        Next

                    End If
                Next
            End If
            ' IsNullOrEmpty covers the case where no store matched and the variable was never
            ' assigned.
            If String.IsNullOrEmpty(mailboxstore) Then
                MsgBox("Error con el Mailbox")
                Return False
            End If

            Dim mbstorent As New DirectoryEntry(mailboxstore)
            mbstorent.Username = Settings.adminLogon
            mbstorent.Password = Settings.adminPassword
            mbstorent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The destination is passed to MoveMailbox as the store's distinguished name, not as
            ' its LDAP path.
            Dim HomeMDB As String = mbstorent.Properties("distinguishedName").Value

            Dim de As DirectoryEntry = New DirectoryEntry()
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Dim ds As DirectorySearcher = New DirectorySearcher()
            ds.SearchRoot = de
            ' The user is searched only after the store is found, so a bad store or server name is
            ' reported before an unknown user.
            ds.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilter(user) + "))"
            Dim results2 As SearchResultCollection = ds.FindAll()


            If results2.Count <> 0 Then
                ' As in the other methods, only the first matching account is used.
                Dim deUser As DirectoryEntry = New DirectoryEntry(results2(0).Path)
                deUser.Username = Settings.adminLogon
                deUser.Password = Settings.adminPassword
                deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                If Not deUser Is Nothing Then
                    ' The cast happens outside the inner Try, so a failed cast reaches the outer
                    ' handler and gives False instead of True.
                    Dim isbox As CDOEXM.IMailboxStore = CType(deUser.NativeObject, CDOEXM.IMailboxStore)
                    Try
                        ' Move and commit share one Try, so a failure in either gives the same
                        ' message and still returns True.
                        isbox.MoveMailbox(HomeMDB)
                        deUser.CommitChanges()
                    Catch ax As System.ArgumentNullException
                        ' ArgumentNullException derives from ArgumentException, so this clause
                        ' must stay before the ArgumentException one; otherwise its specific
                        ' message could never be shown.
                        MsgBox("Error al mover el buxón del usuario, No se pueden introducir argumentos nulos " & ax.Message)
                    Catch ax As System.ArgumentException
                        MsgBox("Error al mover el buxón del usuario, El argumento no está dentro del intervalo esperado " & ax.Message)
                    Catch ax As System.UnauthorizedAccessException
                        MsgBox("Error al mover el buxón del usuario, No tiene permisos para poder hacerlo " & ax.Message)
                    Catch fx As System.FormatException
                        MsgBox("Error al mover el buxón del usuario, El formato de los datos no es el adecuado " & fx.Message)
                    End Try
                    Return True

                Else
                    Return False

                End If
            Else
                ' The method then ends without a Return, giving False, the Boolean default.
                MsgBox("El usuario no existe")
            End If
        Catch e As Exception
            MsgBox(e.Message & vbNewLine & e.ToString)
            Return False
        End Try
    End Function

End Class
