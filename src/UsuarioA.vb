''' <summary>
''' Accepting checks the typed name with UserClass.UserExists, then passes it to
''' RestriccionesEnvio.LoadU and closes, or shows a message and stays open.
''' </summary>
Public Class UsuarioA

    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        If UserClass.UserExists(UsuTextBox.Text) Then
            RestriccionesEnvio.LoadU(UsuTextBox.Text)
            Me.Close()
        Else
            MsgBox("Ese usuario no existe en el directorio activo")
        End If
    End Sub
End Class
