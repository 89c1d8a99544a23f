''' <summary>
''' On accept, hands the typed user name to PermisosBuzon.LoadU, then closes.
''' </summary>
Public Class UToGrant

    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        PermisosBuzon.LoadU(UsuTextBox.Text)
        Me.Close()
    End Sub
End Class
