''' <summary>
''' Only a name that UserClass.UserExists finds is passed to OpcionesEnvio.LoadU before closing;
''' otherwise a message shows and the form stays.
''' </summary>
Public Class UsuarioToAdd

    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        If UserClass.UserExists(UsuTextBox.Text) Then
            OpcionesEnvio.LoadU(UsuTextBox.Text)
            Me.Close()
        Else
            MsgBox("Ese usuario no existe en el directorio activo")
        End If

    End Sub
End Class
