''' <summary>
''' Launcher form whose buttons each open another form through its My.Forms default instance, so
''' repeated clicks reuse one instance per form rather than creating new ones. The user and group
''' property buttons read a name from a text box and pass it to an existence check. Only when that
''' check passes do they load the name into the target form and show it; otherwise they show a
''' message box. Most forms open modelessly with Show, while the move button opens two forms
''' modally, one after another.
''' </summary>
Public Class Pruebas

    Private Sub CrearGrupoButton_Click(sender As System.Object, e As System.EventArgs) Handles CrearGrupoButton.Click
        My.Forms.NuevoGrupo.Show()
    End Sub

    Private Sub CrearUsuarioButton_Click(sender As System.Object, e As System.EventArgs) Handles CrearUsuarioButton.Click
        My.Forms.NuevoUsuario.Show()
    End Sub

    Private Sub PropiedadesUsuarioButton_Click(sender As System.Object, e As System.EventArgs) Handles PropiedadesUsuarioButton.Click
        If UserClass.UserExists(UserTextBox.Text) Then
            ' LoadUser runs before Show so the form has the chosen user when it appears; the same
            ' text box value feeds both the check and the load.
            My.Forms.UserProperties.LoadUser(UserTextBox.Text)
            My.Forms.UserProperties.Show()
        Else
            MsgBox("el usuario no existe")
        End If
    End Sub

    Private Sub BuscarButton_Click(sender As System.Object, e As System.EventArgs) Handles BuscarButton.Click
        My.Forms.Añadir.Show()
    End Sub

    Private Sub PropiedadesGrupoButton_Click(sender As System.Object, e As System.EventArgs) Handles PropiedadesGrupoButton.Click
        If groupClass.GroupExists(GroupTextBox.Text) Then
            ' As with users, the group is loaded before the form is shown.
            My.Forms.PropiedadesGrupo.LoadGroup(GroupTextBox.Text)
            My.Forms.PropiedadesGrupo.Show()
        Else
            MsgBox("el grupo no existe")
        End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub MoveButton_Click(sender As System.Object, e As System.EventArgs) Handles MoveButton.Click
        ' ShowDialog blocks until Añadir closes, so Mover opens only afterwards, and the handler
        ' returns only when both are closed.
        My.Forms.Añadir.ShowDialog()
        My.Forms.Mover.ShowDialog()
    End Sub

    Private Sub ArbolButton_Click(sender As System.Object, e As System.EventArgs) Handles ArbolButton.Click
        My.Forms.Arbol.Show()
    End Sub

    Private Sub RCompartidosButton_Click(sender As System.Object, e As System.EventArgs) Handles RCompartidosButton.Click
        My.Forms.RCompartidos.Show()
    End Sub

    Private Sub DeleteRcompartidoButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteRcompartidoButton.Click
        My.Forms.EliminarRecurso.Show()
    End Sub

    Private Sub RCompartidosArbolButton_Click(sender As System.Object, e As System.EventArgs) Handles RCompartidosArbolButton.Click
        My.Forms.recursosCompartidosArbol.Show()
    End Sub

    Private Sub RenameProfileButton_Click(sender As System.Object, e As System.EventArgs) Handles RenameProfileButton.Click
        My.Forms.RenombrarPerfil.Show()
    End Sub

    Private Sub IExplorerButton_Click(sender As System.Object, e As System.EventArgs) Handles IExplorerButton.Click
        My.Forms.IExplorer.Show()
    End Sub
End Class
