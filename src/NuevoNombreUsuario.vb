Imports System.Text.RegularExpressions

Public Class NuevoNombreUsuario
    Dim Usuario As String

    ''' <summary>
    ''' Must be called before the form is shown, since the Load handler reads the directory using
    ''' this logon name.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    Private Sub NuevoNombreUsuario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NameTextBox.Text = UserClass.GetUserProperty(Usuario, "givenName")
        SurNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sn")
        FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn")
        DisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "DisplayName")
        UserLogNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sAMAccountName")
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' Set by any failed step; each later step still runs, and the dialog closes only if this
        ' stays False.
        Dim errormod As Boolean = False
        'hay que comprobar que no hay errores antes de cambiar el nombre, ya que una vez que se ha cambiado los atributos con el nombre antiguo ya no están accesibles. 
        'si va bien modificamos el usuario y el displayname
        'El nombre de logon
        If UserLogNameTextBox.Text = "" Then
            MsgBox("El nombre de Login del usuario debe tener algún valor")
            errormod = True
        Else
            If UserLogNameTextBox.Text = Usuario Then
                ' An unchanged logon name is not treated as an error, so the remaining attributes
                ' are still written and the dialog can close.
                MsgBox("El nombre de login que se le quiere signar al objeto es el mismo que ya tiene")
            Else
                ' Checked before any write so that a rejected name never reaches the directory.
                If Not checkRejexUName(UserLogNameTextBox.Text) Then
                    errormod = True
                    MsgBox("El nombre de usuario incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>@""")
                Else
                    Try
                        UserClass.SetUserProperty(Usuario, "sAMAccountName", UserLogNameTextBox.Text)
                        ' Updated only after the sAMAccountName write succeeds, because every
                        ' later lookup finds the user by its current logon name; if that write
                        ' throws, the old name stays in use. For example, "jperez" gives the
                        ' principal name "jperez@" followed by the configured DNS domain.
                        Usuario = UserLogNameTextBox.Text
                        'se le cambia el userPrincipalName 
                        UserClass.SetUserProperty(Usuario, "userPrincipalName", UserLogNameTextBox.Text + "@" + Settings.userDNSDomain)
                    Catch ex1 As Exception When UserLogNameTextBox.Text = ""
                        errormod = True
                        MsgBox("Error al intentar asignar el nombre de login al usuario, no se le puede asignar un string vacío " + ex1.Message)
                    Catch ex As Exception
                        errormod = True
                        MsgBox("Error al intentar asignar el nombre de login al usuario " + ex.Message)
                    End Try
                End If
            End If
        End If
        'se intenta cambiar el resto de atributos, siempre y cuando estén rellenos. 
        If NameTextBox.Text = "" Then
            ' An empty box removes the attribute instead of writing an empty string.
            Try
                UserClass.ClearUserProperty(Usuario, "givenName")
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar eliminar el nombre al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "givenName", NameTextBox.Text)
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar asignar el nombre al usuario " + ex.Message)
            End Try
        End If

        If SurNameTextBox.Text = "" Then
            Try
                UserClass.ClearUserProperty(Usuario, "sn")
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar eliminar los apellidos al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "sn", SurNameTextBox.Text)
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar asignar los apellidos al usuario " + ex.Message)
            End Try
        End If

        'DisplayName
        If DisplayNameTextBox.Text = "" Then
            Try
                UserClass.ClearUserProperty(Usuario, "DisplayName")
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar eliminar el nombre de Display al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "DisplayName", DisplayNameTextBox.Text)
            Catch ex As Exception
                errormod = True
                MsgBox("Error al intentar asignar el nombre de Display al usuario " + ex.Message)
            End Try
        End If

        'FullName. Este no se puede dejar en blanco y hay que cambiar el nombre del objeto y la ldap path, así que es lo último que se realiza
        If FullNameTextBox.Text = "" Then
            MsgBox("El FullName (nombre completo) debe tener algún valor")
            errormod = True
            'prevenimos que se introduzca el mismo full name 
        ElseIf FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn") Then
            ' An unchanged full name is handled the same way: it is reported but does not keep the
            ' dialog open.
            MsgBox("El FullName (nombre completo) que se quiere asignar al usuario es el mismo que ya tiene")
        Else
            If Not checkRejexUName(FullNameTextBox.Text) Then
                errormod = True
                MsgBox("El nombre de usuario incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>@""")
            Else
                Try
                    'rename cambia la cn y el nombre a la vez
                    GenericClass.Rename(Usuario, FullNameTextBox.Text, "User")
                Catch ex1 As Exception When FullNameTextBox.Text = ""
                    errormod = True
                    MsgBox("Error al intentar asignar el nombre completo al usuario, no se le puede asignar un string vacío " + ex1.Message)
                Catch ex As Exception
                    errormod = True
                    MsgBox("Error al intentar asignar el nombre completo al usuario " + ex.Message)
                End Try
            End If
        End If
        If Not errormod Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only for one or more characters, none of them \/[]:;|=,+*?&lt;&gt;@". An empty
    ''' string fails because of the +. For example, "j.perez" passes and "j@perez" fails.
    ''' </summary>
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        'voy a meter un chqueo para que el nombre de usuario no tenga caracteres extraños
        Dim regex As New Regex("^([^\\/\[\]:;\|=,\+\*\?<>@""])+$")
        If regex.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
