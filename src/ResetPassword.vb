''' <summary>
''' Resets an account's password and can also make the user change it at the next logon, then writes
''' the outcome to the log and closes the form. Usuario is set only by loadU, so AceptarButton_Click
''' acts on whichever account loadU last stored.
''' </summary>
Public Class ResetPassword
    'sAMAccountName de la cuenta a la que se cambia la contraseña
    Dim Usuario As String

    'El Arbol carga la cuenta antes de mostrar el formulario; se vacían los datos de la vez anterior
    Friend Sub loadU(ByVal user As String)
        Usuario = user
        UsuarioTextBox.Text = user
        PasswordTextBox.Text = ""
        ConfirmPasswordTextBox.Text = ""
        PassChangeCheckBox.Checked = False
    End Sub

    Private Sub AceptarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AceptarButton.Click
        'Compruebo que las password coinciden y no sean ""
        If PasswordTextBox.Text = ConfirmPasswordTextBox.Text And PasswordTextBox.Text <> "" Then
            Dim strL As String = "-------Reseteo Contraseña-------"
            strL = strL & vbNewLine & "Reseteo Contraseña: " & Usuario
            strL = strL & vbNewLine & "Reseteo..."
            Cursor = Cursors.WaitCursor
            Try
                ' If this throws, the Catch skips the next-logon step, so that flag is not set.
                UserClass.ChangePassword(Usuario, PasswordTextBox.Text)
                strL = strL & vbNewLine & "Contraseña cambiada"
                If PassChangeCheckBox.Checked Then
                    ' If only this call throws, the log holds "Contraseña cambiada" followed by
                    ' the error.
                    UserClass.MustChangePasswordNextLogon(UserClass.getUserDirectoryEntry(Usuario))
                    strL = strL & vbNewLine & "El usuario ha de cambiar el password en el siguiente Login"
                End If
            Catch ex As Exception
                MsgBox("Error al cambiar la contraseña " & ex.Message)
                strL = strL & vbNewLine & "Error: al cambiar la contraseña " & ex.Message
            End Try
            Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
            Me.Close()
        Else
            MsgBox("Las contraseñas no coinciden o no tienen nigún valor asignado.", MsgBoxStyle.OkOnly, "Active Directory")
            ' The form stays open for another try, and nothing is logged.
            PasswordTextBox.Text = ""
            ConfirmPasswordTextBox.Text = ""
        End If
    End Sub

    Private Sub CancelarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarButton.Click
        Me.Close()
    End Sub
End Class
