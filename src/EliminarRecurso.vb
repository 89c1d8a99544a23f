' Lets the user pick a server, then one of its shared resources, then an item inside that share,
' and delete that item. Each combo box is filled from the selection in the one before it, so
' choices must be made in that order. The delete step passes all three selections to
' WMIClass.deleteFolder.
Imports System.Management
Imports System.Security.Principal
Public Class EliminarRecurso
    Dim servidores As List(Of String)
    Private Sub EliminarRecurso_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        servidores = GenericClass.CargarServidoresGeneral
        For i = 0 To servidores.Count - 1
            ServerComboBox.Items.Add(servidores(i))
        Next
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Dim recursos As New List(Of String)
        recursos = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString)
        ' Both dependent lists are cleared so entries from a previously chosen server cannot stay
        ' selectable.
        SharedElementsComboBox.Items.Clear()
        ElementsComboBox.Items.Clear()
        For j = 0 To recursos.Count - 1
            SharedElementsComboBox.Items.Add(recursos(j))
        Next
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ' All three combo boxes need a selection; if any SelectedItem is Nothing, ToString throws
        ' before deleteFolder is called and the form stays open.
        WMIClass.deleteFolder(SharedElementsComboBox.SelectedItem.ToString, ServerComboBox.SelectedItem.ToString, ElementsComboBox.SelectedItem.ToString())
        Me.Close()
    End Sub

    Private Sub SharedElementsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SharedElementsComboBox.SelectedIndexChanged
        Dim elementos As New List(Of String)
        ' Builds a UNC path from the two selections. For example, server FS01 and share Datos give
        ' \\FS01\Datos.
        elementos = WMIClass.SFolderelements3("\\" + ServerComboBox.SelectedItem.ToString + "\" + SharedElementsComboBox.SelectedItem.ToString)
        ElementsComboBox.Items.Clear()
        For i = 0 To elementos.Count - 1
            ElementsComboBox.Items.Add(elementos(i))
        Next
    End Sub

End Class
