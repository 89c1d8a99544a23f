''' <summary>
''' Lets the user pick a server, then one of that server's shared resources, and create a named
''' folder there through WMIClass. Loading fills the server list, choosing a server refills the
''' resource list, and the button needs all three values.
''' </summary>
Public Class RCompartidos
    Dim servidores As List(Of String)
    Private Sub RCompartidos_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The field keeps the loaded server list for the form's lifetime.
        servidores = GenericClass.CargarServidoresGeneral()
        For i As Integer = 0 To servidores.Count - 1
            ServerComboBox.Items.Add(servidores(i))
        Next
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Dim recursos As New List(Of String)
        recursos = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString)
        ' Clearing first stops resources from a previously chosen server mixing in.
        SharedElementsComboBox.Items.Clear()
        For i As Integer = 0 To recursos.Count - 1
            SharedElementsComboBox.Items.Add(recursos(i))
        Next
    End Sub

    Private Sub CreateButton_Click(sender As System.Object, e As System.EventArgs) Handles CreateButton.Click
        ' Only an empty string counts as missing, so a folder name of spaces passes.
        If FolderTextBox.Text = "" OrElse SharedElementsComboBox.SelectedItem Is Nothing OrElse ServerComboBox.SelectedItem Is Nothing Then
            ' No le vamos a permitir que pase nada mas :S
            MsgBox("Debe indicar el nombre de la carpeta, el servidor y el recurso compartido.")
        Else
            ' Arguments go resource first, then server, then folder name.
            WMIClass.createFolder(SharedElementsComboBox.SelectedItem.ToString, ServerComboBox.SelectedItem.ToString, FolderTextBox.Text)
            ' Closes only after the create call, never while a field is missing.
            Me.Close()
        End If
    End Sub
End Class
