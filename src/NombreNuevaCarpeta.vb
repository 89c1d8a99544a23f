Public Class NombreNuevaCarpeta
    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        'Comprueba que el usuario ha escrito un nombre y ha pulsado Aceptar
        If NombreTextBox.Text <> "" Then
            'Previamente, se comprueba que el nombre no contine símbolos no permitidos
            Dim nombreValido As Boolean = True
            ' Uses the file-name set rather than the path set, so path separators such as \ are
            ' rejected as well.
            For Each c As Char In IO.Path.GetInvalidFileNameChars()
                If NombreTextBox.Text.Contains(c) Then
                    ' nombreValido stays True only when no invalid character is found.
                    nombreValido = False
                    Exit For
                End If
            Next
            If nombreValido Then 'Si todo es correcto, se escribe el nombre en el TreeView
                recursosCompartidosArbol.loadName(NombreTextBox.Text)
                Me.Close()
            Else
                MsgBox("La carpeta incluye símbolos no permitidos")
            End If
        Else
            MsgBox("El nombre no puede ser un texto vacío")
        End If
    End Sub
End Class
