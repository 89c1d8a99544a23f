Public Class Mover
    'sAMAccountName del objeto a mover
    Dim objeto As String

    'El Arbol (o el buscador Añadir) carga el objeto que se va a mover
    Friend Sub LoadObject(ByVal obj As String)
        objeto = obj
        ObjetoTextBox.Text = obj
    End Sub

    'Crea el arbol del container como lo hace el Arbol: contenedores y unidades organizativas
    Private Sub crearArbol(ByVal dn As String, ByVal NodoPadre As System.Windows.Forms.TreeNode)
        Dim Elementos As List(Of String) = GenericClass.ElementosNodo(dn)
        If Elementos IsNot Nothing Then
            For i As Integer = 0 To Elementos.Count - 1
                NodoPadre.Nodes.Add(Elementos.Item(i), GenericClass.GetName(Elementos.Item(i)))
            Next
        End If
    End Sub

    Private Sub Mover_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Carga la raíz del dominio y sus contenedores (sin destino elegido: Mono no lo quita al vaciar el árbol)
        ContenedoresTreeView.SelectedNode = Nothing
        ContenedoresTreeView.Nodes.Clear()
        ContenedoresTreeView.Nodes.Add(My.Settings.ADRoot, My.Settings.userDNSDomain)
        crearArbol(My.Settings.ADRoot, ContenedoresTreeView.Nodes(My.Settings.ADRoot))
        ContenedoresTreeView.Nodes(My.Settings.ADRoot).Expand()
    End Sub

    Private Sub ContenedoresTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ContenedoresTreeView.AfterSelect
        'Si no se ha extendido el arbol lo extiendo
        If e.Node.Nodes.Count = 0 Then
            Cursor = Cursors.WaitCursor
            crearArbol(e.Node.Name, e.Node)
            e.Node.Expand()
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub AceptarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AceptarButton.Click
        If objeto = "" Then
            MsgBox("No se ha indicado el objeto a mover")
        ElseIf ContenedoresTreeView.SelectedNode Is Nothing Then
            MsgBox("Seleccione el contenedor al que se moverá el objeto")
        Else
            Dim destino As String = ContenedoresTreeView.SelectedNode.Name
            Dim strL As String = "-------Mover-------"
            strL = strL & vbNewLine & "Mover: " & objeto
            strL = strL & vbNewLine & "A: " & destino
            strL = strL & vbNewLine & "Mover..."
            Cursor = Cursors.WaitCursor
            Try
                GenericClass.MoveTo(objeto, destino)
                strL = strL & vbNewLine & "Movido"
            Catch ex As Exception
                MsgBox("Error al mover el objeto " & ex.Message)
                strL = strL & vbNewLine & "Error: al mover el objeto " & ex.Message
            End Try
            Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    Private Sub CancelarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarButton.Click
        Me.Close()
    End Sub
End Class
